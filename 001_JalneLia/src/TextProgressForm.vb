''' <summary>
''' Shows a progress bar from 0% to 100% with a cancel button for an import or an export, choosing
''' the window title from isImport. The constructor sets the bar maximum to ende and loads
''' translated texts from VLanguage.INI in the CALLAROSys folder beside the executable. Callers then
''' advance ProgressValue and poll IsCancel.
''' </summary>
Public Class TextProgressForm
    Private progVal As Integer
    Public Property ProgressValue() As Integer
        Get
            Return progVal
        End Get
        Set(ByVal Value As Integer)
            progVal = Value
            ' ProgressBar throws for a value outside its Minimum..Maximum range, and the maximum
            ' is ende from the constructor, so keep ProgressValue within that range.
            ProgressBar1.Value = Value
        End Set
    End Property
    Public ReadOnly Property IsCancel() As Boolean
        Get
            Return cancel
        End Get
    End Property

    Private cancel As Boolean = False
    Public Language As New CSprachen

    Private AppFileName As String
    Private AppPath As String
    Private SysPath As String

    Public Sub New(ByVal currLang As Lang, ByVal ende As Integer, ByVal isImport As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Cursor = Cursors.WaitCursor
        ProgressBar1.Maximum = ende
        Me.Cursor = Cursors.WaitCursor
        Language.Sprache = currLang
        cancel = False
        progVal = 0
        Dim sPath As String = System.Environment.GetCommandLineArgs()(0)
        Me.AppFileName = System.IO.Path.GetFileNameWithoutExtension(sPath)

        Me.AppPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        If Not Me.AppPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            Me.AppPath = Me.AppPath + System.IO.Path.DirectorySeparatorChar
        End If
        Me.SysPath = Me.AppPath & "CALLAROSys" & System.IO.Path.DirectorySeparatorChar

        Language.ReLoad_Sprache((SysPath & "VLanguage.INI"))
        Label1.Text = "0%"
        Label2.Text = "100%"
        Label4.Text = Language.GetString("*frmProgressForm_Text1")
        Label3.Text = Language.GetString("*frmProgressForm_Text2")
        Button1.Text = Language.GetString("*frmVDFExcelExport_CancelBtn")
        If isImport Then
            Me.Text = Language.GetString("*frmImportExportDialog_XLSX_Import")
        Else
            Me.Text = Language.GetString("*frmImportExportDialog_XLSX_Export")
        End If
        ' Add any initialization after the InitializeComponent() call(s).

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only records the request. Whatever drives the progress has to read IsCancel and stop on
        ' its own.
        cancel = True
    End Sub
End Class
