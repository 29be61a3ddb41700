''' <summary>
''' Shows progress over a number of groups with a cancel button, its texts translated from
''' VLanguage.INI in the CALLAROSys folder beside the executable. The constructor loads the language
''' and stores the start and end values, and Load translates the top-level controls and writes those
''' values into four labels. Callers set NumberOfGroups before advancing GroupValue and poll
''' IsCancel, because the Cancel button only raises a flag.
''' </summary>
Public Class ProgressForm

    Public Enum Lang
        Deutsch = 0
        Englisch = 1
        Polnisch = 2
        Französisch = 3
        Griechisch = 4
    End Enum

    Private errStat As Boolean = False
    Private grpVal As Integer = 0
    Private numOfGrps As Integer = 0

    Private cancel As Boolean = False

    Public Language As New CSprachen

    Private pbstart As Integer = 0
    Private pbende As Integer = 0

    Private AppFileName As String
    Private AppPath As String
    Private SysPath As String

    Public Property GroupValue() As Integer
        Get
            Return grpVal
        End Get
        Set(ByVal Value As Integer)
            grpVal = Value
            ' ProgressBar throws when Value falls outside its Minimum..Maximum range, so
            ' NumberOfGroups must be set before GroupValue goes above the current maximum.
            ProgressBar1.Value = Value
        End Set
    End Property
    Public ReadOnly Property IsCancel() As Integer
        Get
            Return cancel
        End Get
    End Property
    Public Property NumberOfGroups() As Integer
        Get
            Return numOfGrps
        End Get
        Set(ByVal Value As Integer)
            numOfGrps = Value
            ProgressBar1.Maximum = Value
        End Set
    End Property


    Public Sub New(ByVal currLang As Lang, ByVal start As Integer, ByVal ende As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Cursor = Cursors.WaitCursor
        Language.Sprache = currLang
        cancel = False
        Dim sPath As String = System.Environment.GetCommandLineArgs()(0)
        Me.AppFileName = System.IO.Path.GetFileNameWithoutExtension(sPath)

        Me.AppPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        ' Ensures a trailing separator so the concatenation below gives, for example,
        ' C:\App\CALLAROSys\ rather than C:\AppCALLAROSys\.
        If Not Me.AppPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            Me.AppPath = Me.AppPath + System.IO.Path.DirectorySeparatorChar
        End If
        Me.SysPath = Me.AppPath & "CALLAROSys" & System.IO.Path.DirectorySeparatorChar

        pbstart = start
        pbende = ende
        Language.ReLoad_Sprache((SysPath & "VLanguage.INI"))

        Button1.Text = Language.GetString("*frmVDFExcelExport_CancelBtn")
        ' Add any initialization after the InitializeComponent() call(s).

    End Sub

    Private Sub ProgressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ctr As Control

        For Each ctr In Me.Controls
            ' Each control's designer text is used as the lookup key and replaced by its
            ' translation. Controls nested inside containers are not reached by this loop.
            ctr.Text = Language.GetString(ctr.Text)
        Next


        Label4.Text = pbstart
        Label5.Text = pbende
        Label8.Text = pbstart
        Label7.Text = pbende


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        cancel = True
    End Sub

    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseEnter
        ' The form shows a wait cursor, but over the button it switches to the normal arrow so the
        ' button looks clickable. MouseLeave restores the wait cursor.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseLeave
        Me.Cursor = Cursors.WaitCursor
    End Sub

End Class
