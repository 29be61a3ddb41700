' Shows the `.dat` files of one directory as a list, newest first, so the user can pick one. The
' list is built in `Load` from `m_directory`, so the constructor must set that field before the
' form is shown. Confirming a choice stores its name and time in `SelectedFile` and
' `SelectedDate`, then closes the dialog with OK. Other handlers delete the selected files after a
' prompt, open a `ChartDateSelector` on the selected file, or collect file ids as tags.
Imports TELTAVEL.Schnittstellen
Imports System.IO
Imports TELTAVEL


Public Class frmProtokollFiles
    Private Shared s_buffer As Collections.ArrayList = New System.Collections.ArrayList

    Private m_selectedFile As String
    Private m_directory As String
    Private m_selectedDate As Date
    Private m_formatString As String
    Private m_position As Integer
    Private m_segment As Integer
    Private m_mode As DBReportMode
    ''' <summary>
    ''' Supplies the language for the delete prompt and is handed on to `ChartDateSelector`.
    ''' </summary>
    Private m_dbReport As DBReportPro
    Private m_entries As List(Of FileEntry)
    ''' <summary>
    ''' Filled from `tags.txt` by `FilenameToTagsIfAny` and extended by `mnuTagSelected_Click`.
    ''' </summary>
    Private m_tags As List(Of String)

    ''' <summary>
    ''' One list entry per `.dat` file; text and id are both the file name without the extension,
    ''' and `ToString` gives the list box its display text.
    ''' </summary>
    Private Class FileEntry
        Implements IComparable

        Private m_text As Object
        Private m_date As Date
        ''' <summary>
        ''' Friend so the form can rebuild the file path as `m_id + ".dat"`.
        ''' </summary>
        Friend m_id As Object
        Private m_isArchive As Boolean

        Public Sub New(ByVal text As String, ByVal fileDate As Date, ByVal id As String, ByVal isArchive As Boolean)
            m_text = text
            m_date = fileDate
            m_id = id
            m_isArchive = isArchive
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_text
            End Get
        End Property
        Public ReadOnly Property [Date]() As Date
            Get
                Return m_date
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return m_text.ToString
        End Function
        ''' <summary>
        ''' Sorts newest first: if `Me` is older than `obj` it returns 1 and goes after it, if newer
        ''' it returns -1 and goes before it, and equal times give 0.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If CType(obj, FileEntry).m_date = Me.m_date Then
                Return 0
            End If
            If CDate(Me.m_date) < CDate(CType(obj, FileEntry).m_date) Then
                Return 1
            Else
                Return -1
            End If
        End Function

    End Class

    Public ReadOnly Property SelectedFile() As String
        Get
            Return m_selectedFile
        End Get
    End Property
    Public ReadOnly Property SelectedDate() As Date
        Get
            Return m_selectedDate
        End Get
    End Property
    Public Sub New(ByVal dbReport As DBReportPro, ByVal directory As String, ByVal segment As Integer, ByVal mode As DBReportMode, ByVal formatString As String)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_directory = directory
        m_formatString = formatString
        m_segment = segment
        m_mode = mode
        m_dbReport = dbReport
    End Sub
    ''' <summary>
    ''' Routes the Delete key to the same handler as the delete command, so it asks for the same
    ''' confirmation.
    ''' </summary>
    Private Sub lstFiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyUp
        If e.KeyCode = Keys.Delete Then
            Delete_Click(sender, Nothing)
        End If
    End Sub
    Private Sub frmProtokollFiles_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim files() As String = IO.Directory.GetFiles(m_directory)
        Me.m_entries = New List(Of FileEntry)

        For Each file As String In files
            Dim fi As New FileInfo(file)
            If fi.Extension <> ".dat" Then Continue For
            ' The last write time in UTC serves as the entry date that `SelectedDate` later
            ' reports.
            Me.m_entries.Add(New FileEntry(fi.Name.Replace(".dat", ""), fi.LastWriteTimeUtc, fi.Name.Replace(".dat", ""), False))
        Next
        ' Must run before the list is filled so the entries appear in `CompareTo` order.
        Me.m_entries.Sort()
        Me.lstFiles.Items.Clear()
        For Each item As FileEntry In Me.m_entries
            Me.lstFiles.Items.Add(item)
        Next
    End Sub
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        ' With no selection the dialog stays open and the selected file and date keep their old
        ' values.
        If Me.lstFiles.SelectedIndex = -1 Then Return
        Me.m_selectedFile = CType(Me.lstFiles.SelectedItem, FileEntry).Name
        Me.m_selectedDate = CType(Me.lstFiles.SelectedItem, FileEntry).Date
        ' Setting `DialogResult` closes the modal form; the caller then reads `SelectedFile` and
        ' `SelectedDate`.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Answering No leaves both the files and the list untouched.
        If MessageLibrary.Ask(23456, m_dbReport.Language).Wanted = MyDialogResult.No Then Return
        Dim i As Integer
        ' Copies the selection first, because removing items inside a loop over `SelectedItems`
        ' would change that collection while it is being enumerated.
        Dim arraylistForDeleting As Collections.ArrayList = New System.Collections.ArrayList
        For Each SelectedTag As FileEntry In Me.lstFiles.SelectedItems
            arraylistForDeleting.Add(SelectedTag)
        Next SelectedTag
        For i = 0 To arraylistForDeleting.Count - 1
            File.Delete(Path.Combine(m_directory, DirectCast(arraylistForDeleting(i), FileEntry).m_id + ".dat"))
            Me.lstFiles.Items.Remove(arraylistForDeleting(i))
        Next
    End Sub
    Private Sub mnuProperties_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Needs a selected item; the path comes from the entry id, not from the displayed text.
        Dim filename As String = Path.Combine(m_directory, DirectCast(Me.lstFiles.SelectedItem, FileEntry).m_id + ".dat")
        ' Passes the segment and the segment plus 2, together with the current format string.
        Dim cfg As ChartDateSelector = New ChartDateSelector(filename, m_segment, m_segment + 2, m_formatString, m_dbReport)
        cfg.HandleManually = True
        Dim result As DialogResult = cfg.ShowDialog
        If result = DialogResult.OK Then
            ' Only OK keeps the new format, which later calls then pass on.
            m_formatString = cfg.ChartFromDateFormat
        End If
    End Sub
    ''' <summary>
    ''' Starts a fresh list on each call; without `tags.txt` the list stays empty, otherwise it
    ''' holds one entry per line in file order.
    ''' </summary>
    Private Sub FilenameToTagsIfAny()
        Me.m_tags = New List(Of String)

        If File.Exists(m_directory + "\tags.txt") Then
            Dim tagReader As StreamReader = Nothing
            Dim filename As String = Path.Combine(m_directory, "tags.txt")
            tagReader = New StreamReader(filename)
            Dim l As String = tagReader.ReadLine
            Do While Not l Is Nothing
                Me.m_tags.Add(l)
                l = tagReader.ReadLine
            Loop
            tagReader.Close()
        End If
    End Sub
    Private Sub mnuTagSelected_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Appends the id of each selected entry, without checking for ids already in the list.
        For Each selected_Item As Object In Me.lstFiles.SelectedItems
            Me.m_tags.Add(CType(CType(selected_Item, FileEntry).m_id, String))
        Next
    End Sub
    Private Sub lstFiles_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFiles.MouseClick
    End Sub
    Private Sub FilterToFileNames()
    End Sub
End Class
