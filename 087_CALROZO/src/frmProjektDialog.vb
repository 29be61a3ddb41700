' Lets the user pick a project file (*.prj) from glb_ProjekteOrdner and passes the choice out
' through m_Project, m_ProjectFile and m_ProjectFolder. On load the three values are cleared. A
' single project file is accepted at once; otherwise the files are sorted by name and those for
' which Get_Project_Info succeeds are listed. Enter in the list or Button1 then fills the three
' values from the selected name and sets DialogResult to OK. Escape, or a list with no accepted
' projects, ends with Abort, so callers should read the values only after an OK result.
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Public Class frmProjektDialog


    Private Sub frmProjektDialog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Escape aborts from anywhere on the form and sets no project values, so they stay empty
        ' as cleared in Load.
        If e.KeyChar = Chr(Keys.Escape) Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If

    End Sub

    Private Sub frmProjektDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '30.07.2012    '15.09.2010
            Dim strDateien() As String
            Dim strProject As String
            Dim AuftraggeberName As String
            Dim AuftraggeberOrt As String


            ' Cleared first so that a cancelled or failed load leaves no selection from a previous
            ' run.
            m_Project = ""
            m_ProjectFile = ""
            m_ProjectFolder = ""

            ' Clear Items
            Me.ListBox1.Items.Clear()

            ' Paths here and below are joined by plain concatenation, so glb_ProjekteOrdner must
            ' end with a backslash; e.g. "C:\P\" and "Alpha.prj" give file "C:\P\Alpha.prj" and
            ' folder "C:\P\Alpha\".
            strDateien = System.IO.Directory.GetFiles(glb_ProjekteOrdner, "*.prj")
            If strDateien.Length > 0 Then
                If strDateien.Length > 1 Then
                    ' Nach Name sortieren
                    ShellSortString(strDateien, strDateien.Length)
                End If

                ' With exactly one file the dialog closes before it is shown and skips the
                ' Get_Project_Info check; only m_ProjectFile and m_ProjectFolder are set, and
                ' m_Project stays empty.
                If strDateien.Length = 1 Then
                    m_ProjectFile = glb_ProjekteOrdner & System.IO.Path.GetFileName(strDateien(0))
                    m_ProjectFolder = glb_ProjekteOrdner & System.IO.Path.GetFileNameWithoutExtension(strDateien(0)) & "\"
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    '2008-3.0
                    For Each strProject In strDateien
                        AuftraggeberName = ""
                        AuftraggeberOrt = ""
                        ' Customer name and place are filled by reference but not used here; only
                        ' the Boolean result decides whether the project is listed.
                        If Get_Project_Info(strProject, AuftraggeberName, AuftraggeberOrt) Then
                            Me.ListBox1.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strProject))
                        End If
                    Next
                    ' Höhe und Breite festlegen
                    Me.Location = New System.Drawing.Point( _
                     (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2, _
                     (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2 _
                    )

                    ' Reached when Get_Project_Info rejected every file.
                    If Me.ListBox1.Items.Count = 0 Then
                        MessageBox.Show(sLocale(20), "CALROZO", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Me.DialogResult = Windows.Forms.DialogResult.Abort
                        Me.Close()
                    Else
                        ' Das erste Element selektieren
                        Me.ListBox1.SelectedIndex = 0
                        Me.ListBox1.Focus()
                        Me.Focus()

                    End If

                End If

            Else
                MsgBox("no Projekt found!")
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            ' With no selected item, SelectedItem is Nothing and ToString throws; the exception is
            ' swallowed and DialogResult stays unset, so no project is returned.
            m_Project = Me.ListBox1.SelectedItem.ToString
            m_ProjectFile = glb_ProjekteOrdner & m_Project & ".prj"
            m_ProjectFolder = glb_ProjekteOrdner & m_Project & "\"
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Enter) Then

                ' Same derivation as Button1_Click, and both must stay in step.
                m_Project = Me.ListBox1.SelectedItem.ToString
                m_ProjectFile = glb_ProjekteOrdner & m_Project & ".prj"
                m_ProjectFolder = glb_ProjekteOrdner & m_Project & "\"
                Me.DialogResult = Windows.Forms.DialogResult.OK

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
