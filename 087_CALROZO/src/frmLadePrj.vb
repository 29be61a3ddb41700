' Shows a picker for the project files (.prj) found directly in m_appPath and returns the choice
' through the shared fields m_Project, m_ProjectFile and m_ProjectFolder, which the caller reads
' after the dialog ends. Load clears those fields, then looks for project files. If there is
' exactly one, it picks that project and closes with OK without waiting for input. If there are
' several, it lists their names, and the load button or Enter fills the fields from the selected
' row. If there are none, or the user cancels, the result is Abort.
Option Strict Off
Option Explicit On 
Public Class frmLadePrj
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	Private Sub frmLadePrj_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
        Dim DirName() As String
		Try 
            If MouseUnsichtbar Then
                ShowCursor(0)
            End If
            ' Cleared first, so the no-file and cancel paths hand back empty strings rather than
            ' an earlier choice.
            m_Project = ""
            m_ProjectFile = ""
            m_ProjectFolder = ""

            DirName = System.IO.Directory.GetFiles(m_appPath, "*.prj")
            If DirName.Length > 0 Then
                If DirName.Length > 1 Then ShellSortString(DirName, DirName.Length)
                If DirName.Length = 1 Then
                    'Only one:
                    m_Project = System.IO.Path.GetFileNameWithoutExtension(DirName(0))
                    ' m_appPath is joined without adding a separator, so it must already end with
                    ' one; for Demo.prj this gives m_appPath & "Demo.prj" and folder m_appPath &
                    ' "Demo\".
                    m_ProjectFile = m_appPath & (System.IO.Path.GetFileName(DirName(0)))
                    m_ProjectFolder = m_appPath & (System.IO.Path.GetFileNameWithoutExtension(DirName(0))) & IO.Path.DirectorySeparatorChar
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Close()
                Else

                    For Each act As String In DirName
                        lvPrj.Items.Add(New System.Windows.Forms.ListViewItem(System.IO.Path.GetFileNameWithoutExtension(act)))
                    Next
                    ' Centres on the primary screen's working area, e.g. (1920 - 400) / 2 = 760
                    ' from the left.
                    Me.Location = New Point((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2, (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)

                    If lvPrj.Items.Count = 0 Then
                        MessageBox.Show(sLocale(20), "CALROZO", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        DialogResult = System.Windows.Forms.DialogResult.Abort
                        Close()
                    Else
                        ' Preselects the first row so that Enter or the load button works at once.
                        lvPrj.Items.Item(0).Selected = True
                        lvPrj.Focus()
                    End If
                End If
            Else
                MsgBox("no Projekt found!")
                DialogResult = System.Windows.Forms.DialogResult.Abort
                Close()
            End If
            
		Catch 
		End Try
	End Sub
    Private Sub btnLaden_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnLaden.Click
        Try

            ' SelectedIndices(0) throws when no row is selected; the empty Catch then leaves the
            ' dialog open and the fields unchanged.
            m_Project = lvPrj.Items(lvPrj.SelectedIndices(0)).Text
            m_ProjectFile = m_appPath & lvPrj.Items(lvPrj.SelectedIndices(0)).Text & ".prj"
            m_ProjectFolder = m_appPath & lvPrj.Items(lvPrj.SelectedIndices(0)).Text & IO.Path.DirectorySeparatorChar
            ' Setting DialogResult on a modal form ends it, so no Close call is needed.
            DialogResult = System.Windows.Forms.DialogResult.OK
        Catch 
        End Try
    End Sub
    Private Sub lvPrj_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvPrj.KeyPress
        Try
            ' Enter does the same as the load button.
            If e.KeyChar = vbCr Then
                m_Project = lvPrj.Items(lvPrj.SelectedIndices(0)).Text
                m_ProjectFile = m_appPath & lvPrj.Items(lvPrj.SelectedIndices(0)).Text & ".prj"
                m_ProjectFolder = m_appPath & lvPrj.Items(lvPrj.SelectedIndices(0)).Text & IO.Path.DirectorySeparatorChar
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch 
        End Try
    End Sub

    Private Sub Button1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_Project = ""
        m_ProjectFile = ""
        m_ProjectFolder = ""
        DialogResult = System.Windows.Forms.DialogResult.Abort
        Close()
    End Sub
End Class
