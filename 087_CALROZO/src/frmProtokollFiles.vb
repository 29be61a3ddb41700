' Shows a top-most picker dialog that lists either CSV protocol files from a folder or the user
' tables of a database connection, and passes the chosen entry to a DBReportPro instance for
' loading. The Load event centres the form, sets the caption and starts a background thread
' running FillList, which goes to GetFiles or GetTables depending on _mode. Those methods fill
' _fileList or _fileNameList on the worker thread, then hand control to the UI thread through
' setTitle and OnAddFilesToList. Enter or the Load button then calls LoadSelectedFile or
' LoadSelectedTable. _lastIndex remembers the row loaded last so the same row is not loaded twice
' in a row.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Threading
Imports System.IO
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient

''' <summary>
''' The caller supplies the report object, folder, segment number, mode and date format, and reads
''' SelectedFile and SelectedDate afterwards.
''' </summary>
Public Class frmProtokollFiles

#Region " Declarations "

    ''' <summary>
    ''' Folder searched in ByDate and ByName modes; LoadSelectedFile also uses it to rebuild full
    ''' paths, and the caption shows its last part.
    ''' </summary>
    Private _directory As String
    Private _selectedFile As String
    ''' <summary>
    ''' Set only when a DateFile entry is loaded; loading a name-only entry leaves the previous
    ''' value in place.
    ''' </summary>
    Private _selectedDate As Date
    ''' <summary>
    ''' Format handed to Date.ToString for the list text; an invalid format falls back to the
    ''' default date text.
    ''' </summary>
    Private _formatString As String
    ''' <summary>
    ''' In ByName mode it becomes a two-digit suffix of the search pattern; in ByDate mode it must
    ''' equal the trailing number parsed from each file name.
    ''' </summary>
    Private _segment As Integer
    ''' <summary>
    ''' Index of the row loaded last, or -1 before any load; it is compared with SelectedIndex to
    ''' block reloading the same row.
    ''' </summary>
    Private _lastIndex As Integer
    Private _mode As DBReportMode
    Private _dbReport As DBReportPro

    ''' <summary>
    ''' Holds the parsed entries for ByDate mode only; ByName and Database modes use _fileNameList
    ''' instead.
    ''' </summary>
    Private _fileList As List(Of DateFile)
    Private _fileNameList As List(Of String)

    ''' <summary>
    ''' List item that pairs a file's full path with the date parsed from its name; the list box
    ''' shows ToString, the preformatted date text.
    ''' </summary>
    Private Class DateFile
        Implements IComparable

        Private _filename As String
        Private _filedate As Date
        Private _formattedDate As String

        Public Sub New(ByVal filename As String, ByVal filedate As Date, ByVal formattedDate As String)
            _filename = filename
            _filedate = filedate
            _formattedDate = formattedDate
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return _filename
            End Get
        End Property

        Public ReadOnly Property FileDate() As Date
            Get
                Return _filedate
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _formattedDate
        End Function

        ''' <summary>
        ''' The comparison is reversed so List.Sort puts the newest date first, e.g. 05.03.2021
        ''' against 01.03.2021 returns -1, so the March 5 file is listed above March 1; equal dates
        ''' keep no defined order.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim d As DateFile = CType(obj, DateFile)
            If Date.Compare(_filedate, d.FileDate) > 0 Then
                Return -1
            ElseIf Date.Compare(_filedate, d.FileDate) < 0 Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

#End Region '" Declarations "

#Region " Constructor "

    Public Sub New(ByVal dbReport As DBReportPro, _
                   ByVal directory As String, _
                   ByVal segment As Integer, _
                   ByVal mode As DBReportMode, _
                   ByVal formatString As String)
        MyBase.New()

        InitializeComponent()

        ' Keeps the picker above the report window while the user moves between them.
        Me.TopMost = True

        _directory = directory
        _mode = mode
        _segment = segment
        _formatString = formatString
        _dbReport = dbReport
        ' -1 matches no real index, so the first selection always counts as new.
        _lastIndex = -1
    End Sub

#End Region '" Constructor "

#Region " Properties "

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

#End Region '" Properties "

#Region " Form Events "

    ''' <summary>
    ''' Enter loads the current row like the Load button; ByDate and ByName both go through
    ''' LoadSelectedFile.
    ''' </summary>
    Private Sub frmProtokollFiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                If _mode = DBReportMode.Database Then
                    LoadSelectedTable()
                Else
                    LoadSelectedFile()
                End If

            Case Keys.Escape
                e.Handled = True
                ' When the form is shown with ShowDialog, setting DialogResult closes it and
                ' returns Cancel to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select
    End Sub

    Private Sub frmProtokollFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Centres the form on the desktop area held in the glb_Desktop globals, e.g. X 0, width
        ' 1920 and form width 400 give Left = 0 + 760.
        Me.Location = New Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), glb_DesktopY + CInt((glb_DesktopH - Me.Height) / 2))
        SetIcon(Me)
        'diable control box minimize/maximize functions
        Me.MinimizeBox = False
        Me.MaximizeBox = False

        Select Case _mode
            Case DBReportMode.ByDate, DBReportMode.ByName
                ' A null or missing folder leaves an empty caption instead of throwing.
                If (Not _directory Is Nothing) AndAlso IO.Directory.Exists(_directory) Then
                    Dim di As New IO.DirectoryInfo(_directory)
                    Me.Text = di.Name
                    di = Nothing
                Else
                    Me.Text = String.Empty
                End If

            Case DBReportMode.Database
                If Not _dbReport Is Nothing Then
                    If _dbReport.DBConnection IsNot Nothing Then
                        Me.Text = _dbReport.DBConnection.Database
                    End If
                End If
        End Select

        ' Sizes the button once before the list is filled; the Resize handler repeats this later.
        FitButton()

        ' The list is filled off the UI thread so a slow folder scan or database query does not
        ' freeze the dialog; as a background thread it does not keep the process alive at exit.
        Dim thread As New System.Threading.Thread(AddressOf FillList)
        thread.IsBackground = True
        thread.Start()
    End Sub

#End Region '" Form Events "

#Region " FillListSection "

    'must be parallized 
    'in new thread !!!!!! 
    Private Sub FillList()
        ' Catches whatever GetFiles or GetTables let through, including assembly load failures
        ' that occur when the database client types are first used.
        Try
            Select Case _mode
                Case DBReportMode.ByDate, DBReportMode.ByName
                    GetFiles()
                Case DBReportMode.Database
                    GetTables()
            End Select
        Catch exIO As Exception
            'System.IO.FileNotFoundException from a missing Firebirdsql.data.dll cause Loading Assemblies error ar runtime
            'because Firebirdsql.data.dll not includes in installserivce 
            'Error = Could not load file or assembly 'FirebirdSql.Data.FirebirdClient, Version=2.1.0.0, Culture=neutral, PublicKeyToken=3750abcc3150b00c' or one of its dependencies. The system cannot find the file specified.

            'System.IO.IOException from a wrong Firebirdsql.data.dll cause Loading Assemblies error ar runtime
            'Error = Could not load file or assembly 'FirebirdSql.Data.FirebirdClient, Version=2.1.0.0, Culture=neutral, PublicKeyToken=3750abcc3150b00c' or one of its dependencies. The located assembly's manifest definition does not match the assembly reference. (Exception from HRESULT: 0x80131040)

            'System.Threading.ThreadAbortException from a Me.End for End whole VOKPLUS.exe in development
            'Error = System.Threading.ThreadAbortException: Thread was being aborted.

            If TypeOf (exIO) Is System.IO.FileNotFoundException Then
                ' FileNotFoundException is tested before IOException because it derives from
                ' IOException; in the reverse order the missing-assembly case would be logged as a
                ' wrong version.
                Dim fileEx As System.IO.FileNotFoundException = CType(exIO, System.IO.FileNotFoundException)
                DB_Logging("FillList()", "Missing Assembly: " & fileEx.Message)
            ElseIf TypeOf (exIO) Is System.IO.IOException Then
                Dim ioEx As System.IO.IOException = CType(exIO, System.IO.IOException)
                DB_Logging("FillList()", "Wrong Assembly-Version: " & ioEx.Message)
            ElseIf TypeOf (exIO) Is System.Threading.ThreadAbortException Then
                ' A thread abort is swallowed without logging.
                Dim abortEx As System.Threading.ThreadAbortException = CType(exIO, System.Threading.ThreadAbortException)
            Else
                DB_Logging("FillList()", exIO.Message)
            End If
        End Try
    End Sub

#Region " Folder "

    'must be parallized !
    Private Sub GetFiles()
        ' Scans the folder, parses a day, month, two-digit year and segment number out of each
        ' file name, and fills the list for the current mode before pushing it to the UI.
        Try
            ' Shows the loading caption; the Finally block restores the normal caption even after
            ' an error or abort.
            Me.setTitle(True)

            If (Not _directory Is Nothing) AndAlso IO.Directory.Exists(_directory) Then
                Dim search As String = String.Empty
                Dim searchMdb As String = String.Empty
                ' ByName narrows the search to the segment suffix, e.g. segment 3 gives "*03.CSV";
                ' ByDate takes every CSV and filters by segment after parsing.
                If _mode = DBReportMode.ByName Then
                    search = "*" & Format(_segment, "00") & ".CSV"
                    searchMdb = "*" & Format(_segment, "00") & ".MDB"
                Else
                    search = "*.CSV"
                    searchMdb = "*.MDB"
                End If

                Dim dir As New IO.DirectoryInfo(_directory)
                Dim files() As IO.FileInfo = dir.GetFiles(search)

                ' With no matching files the lists are neither cleared nor pushed, so the list box
                ' stays empty.
                If (Not files Is Nothing) AndAlso files.Length > 0 Then
                    If _fileList Is Nothing Then
                        _fileList = New List(Of DateFile)
                    Else
                        _fileList.Clear()
                    End If
                    If _fileNameList Is Nothing Then
                        _fileNameList = New List(Of String)
                    Else
                        _fileNameList.Clear()
                    End If

                    Dim i As Integer
                    Dim ok As Boolean
                    Dim fileDateStr As String
                    Dim temp() As String
                    Dim segment As Integer
                    Dim year As Integer
                    Dim month As Integer
                    Dim day As Integer
                    Dim fileDate As Date
                    Dim data As String

                    For i = 0 To files.Length - 1
                        ok = False
                        fileDateStr = System.IO.Path.GetFileNameWithoutExtension(files(i).Name)
                        temp = Nothing
                        ' Underscore form DD_MM_YYS: "05_03_217" gives day 05, month 03, year
                        ' 2021, segment 7; it needs at least 9 characters and an underscore that
                        ' is not the first character.
                        If fileDateStr.IndexOf("_") > 0 Then
                            If fileDateStr.Length >= 9 Then
                                ReDim temp(3)
                                temp(0) = fileDateStr.Substring(0, 2)
                                temp(1) = fileDateStr.Substring(3, 2)
                                temp(2) = "20" & fileDateStr.Substring(6, 2)
                                temp(3) = fileDateStr.Substring(8, 1)
                            End If
                        ElseIf fileDateStr.Length >= 7 Then
                            ReDim temp(3)
                            temp(0) = fileDateStr.Substring(0, 2)
                            temp(1) = fileDateStr.Substring(2, 2)
                            temp(2) = "20" & fileDateStr.Substring(4, 2)
                            temp(3) = fileDateStr.Substring(6)
                        End If

                        ' temp stays Nothing for names that are too short, so ok remains False and
                        ' the name can only appear in ByName mode.
                        If Not temp Is Nothing AndAlso temp.Length = 4 Then
                            ' All four parts must be integers; any failure leaves ok False.
                            If IntegerTryParse(temp(0), day) AndAlso _
                                IntegerTryParse(temp(1), month) AndAlso _
                                IntegerTryParse(temp(2), year) AndAlso _
                                IntegerTryParse(temp(3), segment) Then
                                Try
                                    ' An impossible date such as month 13 or 31 February throws
                                    ' here; it is swallowed and ok stays False.
                                    fileDate = New Date(year, month, day)
                                    ok = True
                                Catch
                                End Try

                                ' A file is listed in ByDate mode only if its date is valid and
                                ' its segment matches, e.g. "0503214" is skipped when _segment is
                                ' 7.
                                If _mode = DBReportMode.ByDate Then
                                    If ok AndAlso segment = _segment Then
                                        Try
                                            ' An invalid _formatString throws FormatException; the
                                            ' default date text is shown instead.
                                            data = fileDate.ToString(_formatString)
                                        Catch
                                            data = fileDate.ToString()
                                        End Try
                                        _fileList.Add(New DateFile(files(i).FullName, fileDate, data))
                                        data = Nothing
                                    End If
                                End If
                            End If
                        End If
                        ' In ByName mode only names that do not parse as a valid date are listed,
                        ' e.g. "REPORT03" splits into "RE", "PO", "20RT", "03", fails to parse and
                        ' is added without extension.
                        If _mode = DBReportMode.ByName AndAlso (Not ok) Then
                            _fileNameList.Add(System.IO.Path.GetFileNameWithoutExtension(files(i).Name))
                        End If
                        temp = Nothing
                        fileDateStr = Nothing
                    Next 'For i = 0 To files.Length - 1

                    ' Sorting before OnAddFilesToList puts ByDate entries newest first through
                    ' DateFile.CompareTo and ByName entries in alphabetical order.
                    Select Case _mode
                        Case DBReportMode.ByDate
                            If (Not _fileList Is Nothing) AndAlso (_fileList.Count > 0) Then
                                _fileList.Sort()
                            End If

                        Case DBReportMode.ByName
                            If (Not _fileNameList Is Nothing) AndAlso (_fileNameList.Count > 0) Then
                                _fileNameList.Sort()
                            End If
                    End Select

                    ' Blocks until the UI thread has copied the list into the list box.
                    OnAddFilesToList()
                End If 'If (Not files Is Nothing) AndAlso files.Length > 0 Then
                files = Nothing
                dir = Nothing
            End If  'If (Not _directory Is Nothing) AndAlso IO.Directory.Exists(_directory) Then

        Catch threadEx As System.Threading.ThreadAbortException
        Catch ex As Exception
            DB_Logging("GetFiles()", ex.Message)
        Finally
            Me.setTitle(False)
        End Try
    End Sub

#End Region '" Folder "

#Region " Database "

    'must be parallized !
    Private Sub GetTables()
        ' Opens a provider-specific connection from getConnectString, reads the first column of
        ' every returned row into _fileNameList, and shows the result only if at least one table
        ' was found.
        Try
            Me.setTitle(True)

            If Not _dbReport Is Nothing Then
                If _dbReport.DBConnection IsNot Nothing Then

                    If _fileNameList Is Nothing Then
                        _fileNameList = New List(Of String)
                    Else
                        _fileNameList.Clear()
                    End If

                    Select Case _dbReport.DBConnection.DBMS
                        Case DBMS.Firebird
                            Dim cnString As String = Nothing
                            Dim cn As FbConnection = Nothing
                            Dim cmd As FbCommand = Nothing
                            Dim dr As FbDataReader = Nothing

                            Try
                                cnString = _dbReport.DBConnection.getConnectString()
                                cn = New FbConnection(cnString)
                                ' User tables only: RDB$SYSTEM_FLAG = 0 excludes system relations,
                                ' RDB$VIEW_BLR IS NULL excludes views, and the names come back
                                ' sorted.
                                cmd = New FbCommand("SELECT RDB$RELATION_NAME FROM RDB$RELATIONS" & _
                                                    " WHERE RDB$SYSTEM_FLAG = 0" & _
                                                    " AND RDB$VIEW_BLR IS NULL" & _
                                                    " ORDER BY RDB$RELATION_NAME", cn)
                                cn.Open()
                                dr = cmd.ExecuteReader()

                                Do While dr.Read()
                                    _fileNameList.Add(dr(0).ToString())
                                Loop
                            Catch threadEx As System.Threading.ThreadAbortException
                            Catch ex As Exception
                                DB_Logging("GetTables()", ex.Message)
                            Finally
                                ' Each provider block releases its own connection, command and
                                ' reader here, so a failing query does not leave a connection
                                ' open.
                                cnString = Nothing
                                If cn IsNot Nothing Then
                                    If cn.State = ConnectionState.Open Then
                                        cn.Close()
                                    End If
                                    cn.Dispose()
                                    cn = Nothing
                                End If
                                If cmd IsNot Nothing Then
                                    cmd.Dispose()
                                    cmd = Nothing
                                End If
                                If dr IsNot Nothing Then
                                    If Not dr.IsClosed Then
                                        dr.Close()
                                    End If
                                    dr = Nothing
                                End If
                            End Try

                        Case DBMS.Microsoft_SQL_Server
                            Dim cnString As String = Nothing
                            Dim cn As SqlConnection = Nothing
                            Dim cmd As SqlCommand = Nothing
                            Dim dr As SqlDataReader = Nothing

                            Try
                                cnString = _dbReport.DBConnection.getConnectString()
                                cn = New SqlConnection(cnString)
                                ' The first column of SYS.TABLES is the table name; this query
                                ' returns no defined order, unlike the Firebird one.
                                cmd = New SqlCommand("SELECT * FROM SYS.TABLES", cn)
                                cn.Open()
                                dr = cmd.ExecuteReader()

                                Do While dr.Read()
                                    _fileNameList.Add(dr(0).ToString())
                                Loop

                            Catch threadEx As System.Threading.ThreadAbortException
                            Catch ex As SqlException
                                DB_Logging("GetTables()", ex.Message)
                            Catch ex As Exception
                                DB_Logging("GetTables()", ex.Message)
                            Finally
                                cnString = Nothing
                                If cn IsNot Nothing Then
                                    If cn.State = ConnectionState.Open Then
                                        cn.Close()
                                    End If
                                    cn.Dispose()
                                    cn = Nothing
                                End If
                                If cmd IsNot Nothing Then
                                    cmd.Dispose()
                                    cmd = Nothing
                                End If
                                If dr IsNot Nothing Then
                                    If Not dr.IsClosed Then
                                        dr.Close()
                                    End If
                                    dr = Nothing
                                End If
                            End Try

                        Case DBMS.MySQL
                            Dim cnString As String = Nothing
                            Dim cn As MySqlConnection = Nothing
                            Dim cmd As MySqlCommand = Nothing
                            Dim dr As MySqlDataReader = Nothing

                            Try
                                cnString = _dbReport.DBConnection.getConnectString()
                                cn = New MySqlConnection(cnString)
                                ' SHOW TABLES returns one column with the table names of the
                                ' current database.
                                cmd = New MySqlCommand("SHOW TABLES", cn)
                                cn.Open()
                                dr = cmd.ExecuteReader()

                                Do While dr.Read()
                                    _fileNameList.Add(dr(0).ToString())
                                Loop

                            Catch threadEx As Threading.ThreadAbortException
                            Catch ex As MySqlException
                                DB_Logging("GetTables()", ex.Message)
                            Catch ex As Exception
                                DB_Logging("GetTables()", ex.Message)
                            Finally
                                cnString = Nothing
                                If cn IsNot Nothing Then
                                    If cn.State = ConnectionState.Open Then
                                        cn.Close()
                                    End If
                                    cn.Dispose()
                                    cn = Nothing
                                End If
                                If cmd IsNot Nothing Then
                                    cmd.Dispose()
                                    cmd = Nothing
                                End If
                                If Not dr Is Nothing Then
                                    If Not dr.IsClosed Then
                                        dr.Close()
                                    End If
                                    dr = Nothing
                                End If
                            End Try
                    End Select

                    ' When the query failed or found nothing, the list box is left untouched.
                    If Not _fileNameList Is Nothing AndAlso _fileNameList.Count > 0 Then
                        OnAddFilesToList()
                    End If ' If Not _fileNameList Is Nothing AndAlso _fileNameList.Count > 0 Then
                End If
            End If
        Catch ex As Exception
        Finally
            ' Restores the database name as caption whether or not the query succeeded.
            Me.setTitle(False)
        End Try
    End Sub

#End Region '" Database "

#Region " Add ListItems "

    ''' <summary>
    ''' Control.Invoke runs AddFilesToList on the UI thread and waits for it; if the form was closed
    ''' before the worker finished, the resulting exception is swallowed.
    ''' </summary>
    Private Sub OnAddFilesToList()
        Try
            Dim d As New EventHandler(AddressOf AddFilesToList)
            Me.Invoke(d)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the prepared list into the list box; ByDate adds DateFile objects and the other modes
    ''' add strings, and LoadSelectedFile relies on that item type to pick its branch.
    ''' </summary>
    Private Sub AddFilesToList(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            ' BeginUpdate and EndUpdate stop the list box from redrawing after every added item.
            Me.lstFiles.BeginUpdate()
            Select Case _mode
                Case DBReportMode.ByDate
                    If (Not _fileList Is Nothing) AndAlso _fileList.Count > 0 Then
                        For i = 0 To _fileList.Count - 1
                            Me.lstFiles.Items.Add(_fileList.Item(i))
                        Next
                    End If

                Case DBReportMode.ByName, DBReportMode.Database
                    If (Not _fileNameList Is Nothing) AndAlso _fileNameList.Count > 0 Then
                        For i = 0 To _fileNameList.Count - 1
                            Me.lstFiles.Items.Add(_fileNameList.Item(i))
                        Next
                    End If
            End Select
            Me.lstFiles.EndUpdate()
        Catch
        End Try
    End Sub

#End Region '" Add ListItems "

#End Region '" FillListSection "

#Region " ListBoxSelection "


    ''' <summary>
    ''' Enables the Load button only for a real selection that differs from the row loaded last.
    ''' </summary>
    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedIndexChanged
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Function: lstFiles_SelectedIndexChanged
        '
        '
        ' Parameters: sender - Object
        '             e      - EventArgs
        '
        'Created: 09.02.2011
        '       1.0
        'Modified:
        '
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""

        If Not sender Is Nothing AndAlso TypeOf (sender) Is ListBox Then
            Dim lb As ListBox = CType(sender, ListBox)
            ' e.g. after row 2 was loaded, _lastIndex is 2: selecting row 2 again keeps the button
            ' disabled and selecting row 4 enables it.
            btnLoad.Enabled = (lb.SelectedIndex >= 0) AndAlso (lb.SelectedIndex <> _lastIndex)
            lb = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same routing as the Enter key in the KeyUp handler.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Function: btnLoad_Click
        '
        '
        ' Parameters: sender - Object
        '             e      - EventArgs
        '
        'Created: 09.02.2011
        '       1.0
        'Modified:
        '
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""

        Select Case _mode
            Case DBReportMode.ByDate, DBReportMode.ByName
                LoadSelectedFile()

            Case DBReportMode.Database
                LoadSelectedTable()
        End Select
    End Sub

#End Region '" ListBoxSelection "

#Region " FormSubs "

    Private Sub frmProtokollFiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        FitButton()
    End Sub

    ''' <summary>
    ''' Places the button directly under the list and stretches it to the bottom of the client area,
    ''' e.g. client height 300 and list bottom 250 give Top 250 and Height 50.
    ''' </summary>
    Private Sub FitButton()
        Me.btnLoad.Top = Me.lstFiles.Bottom
        Me.btnLoad.Height = Me.ClientRectangle.Height - Me.btnLoad.Top
    End Sub

#End Region '" FormSubs "

#Region " File or Table select "

    ''' <summary>
    ''' Hands the selected file to _dbReport.LoadFile, records it in SelectedFile and SelectedDate,
    ''' and disables the button until another row is chosen.
    ''' </summary>
    Private Sub LoadSelectedFile()
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Function: LoadSelectedFile
        '
        ' Description: prepare file by selected ListEntry
        '              set dbReport LoadFile()
        '              btnLoad disabled and _lastIndex = SelectedIndex (No more Double selection)
        ' Created: 09.02.2011
        '       1.0
        'Modified:
        '
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""

        If Not _dbReport Is Nothing Then
            If Me._lastIndex <> Me.lstFiles.SelectedIndex Then
                If (Not Me.lstFiles.SelectedItem Is Nothing) Then
                    If TypeOf (Me.lstFiles.SelectedItem) Is DateFile Then
                        Dim d As DateFile = CType(Me.lstFiles.SelectedItem, DateFile)
                        _selectedFile = d.FileName
                        _selectedDate = d.FileDate
                        ' A DateFile entry passes its full path and parsed date directly.
                        _dbReport.LoadFile(d.FileName, d.FileDate, ";", 0)
                        _lastIndex = Me.lstFiles.SelectedIndex
                        btnLoad.Enabled = False
                        d = Nothing

                    ElseIf TypeOf (Me.lstFiles.SelectedItem) Is String Then
                        'maybe file has  extension => collect file extension

                        If (Me.lstFiles.SelectedItem.ToString.EndsWith(".CSV", StringComparison.InvariantCultureIgnoreCase) OrElse _
                            Me.lstFiles.SelectedItem.ToString.EndsWith(".MDB", StringComparison.InvariantCultureIgnoreCase)) Then
                            ' Names collected by GetFiles have no extension, so this branch is
                            ' taken only if an entry already ends in .CSV or .MDB; otherwise a CSV
                            ' file with the name is tried before an MDB file.
                            _selectedFile = System.IO.Path.Combine(_directory, Me.lstFiles.SelectedItem.ToString)
                        ElseIf System.IO.File.Exists(System.IO.Path.Combine(_directory, Me.lstFiles.SelectedItem.ToString & ".CSV")) Then
                            ' File with .CSV is Existing !
                            _selectedFile = System.IO.Path.Combine(_directory, Me.lstFiles.SelectedItem.ToString & ".CSV")
                        ElseIf System.IO.File.Exists(System.IO.Path.Combine(_directory, Me.lstFiles.SelectedItem.ToString & ".MDB")) Then
                            ' File with .MDB is Existing ! 
                            _selectedFile = System.IO.Path.Combine(_directory, Me.lstFiles.SelectedItem.ToString & ".MDB")
                        End If

                        ' Name-only entries carry no parsed date, so Date.MinValue is passed and
                        ' _selectedDate keeps its earlier value.
                        _dbReport.LoadFile(_selectedFile, Date.MinValue, ";", 0)

                        _lastIndex = Me.lstFiles.SelectedIndex
                        btnLoad.Enabled = False

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the selected table name to _dbReport.LoadTable, using the same _lastIndex guard and
    ''' button handling as LoadSelectedFile.
    ''' </summary>
    Private Sub LoadSelectedTable()
        '"""""""""""""""""""""""""
        'Sub : LoadSelectedTable
        'Function:
        'Parameters:
        'Returns:
        'Date: 06.12.2010
        'Change: 
        'Changed Date:
        '"""""""""""""""""""""""""

        If Not _dbReport Is Nothing Then
            If _lastIndex <> lstFiles.SelectedIndex AndAlso Not lstFiles.SelectedItem Is Nothing Then
                If TypeOf (lstFiles.SelectedItem) Is String Then
                    _dbReport.LoadTable(lstFiles.SelectedItem.ToString)
                    _lastIndex = lstFiles.SelectedIndex
                    btnLoad.Enabled = False
                End If
            End If
        End If
    End Sub

#End Region '" File or Table select "

#Region " Title "

    ''' <summary>
    ''' Called from the worker thread by GetFiles and GetTables; InvokeRequired sends the call back
    ''' to the UI thread, because the caption may only be changed there.
    ''' </summary>
    Private Sub setTitle(ByVal loading As Boolean)
        Try
            If Me.InvokeRequired Then
                ' Invoke waits until the caption is set, then Return skips the rest on the worker
                ' thread.
                Me.Invoke(New Action(Of Boolean)(AddressOf setTitle), loading)
                Return
            End If
            If loading Then
                Select Case _mode
                    Case DBReportMode.ByDate, DBReportMode.ByName
                        Me.Text = "Loading Files..."

                    Case DBReportMode.Database
                        Me.Text = "Loading Tables..."
                End Select
            Else
                ' Restores the same caption the Load event set: the folder name, or the database
                ' name of the connection.
                Select Case _mode
                    Case DBReportMode.ByDate, DBReportMode.ByName
                        If (Not Me._directory Is Nothing) AndAlso IO.Directory.Exists(_directory) Then
                            Dim di As New IO.DirectoryInfo(_directory)
                            Me.Text = di.Name
                            di = Nothing
                        Else
                            Me.Text = String.Empty
                        End If

                    Case DBReportMode.Database
                        If Not _dbReport Is Nothing Then
                            If _dbReport.DBConnection IsNot Nothing Then
                                Me.Text = _dbReport.DBConnection.Database
                            End If
                        End If
                End Select
            End If
        Catch
        End Try
    End Sub

#End Region '" Title "

End Class
