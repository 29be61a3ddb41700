''' <summary>
''' Fills lvPrj with the project file names of calrozoSolution.Projects and closes the form with OK
''' once an entry is selected, or with Cancel from Button1.
''' </summary>
Public Class frmLadePrj

    Private Sub frmLadePrj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intI As Integer
        Dim objItem As System.Windows.Forms.ListViewItem
        ' Items keep the order of calrozoSolution.Projects, so a selected index equals the project
        ' index.
        For intI = 0 To calrozoSolution.Projects.Count - 1 Step 1
            objItem = New System.Windows.Forms.ListViewItem(calrozoSolution.Projects(intI).ProjektFile)
            lvPrj.Items.Add(objItem)
        Next intI
    End Sub

    Private Sub btnLaden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLaden.Click
        ' With nothing selected, DialogResult stays unset, so the form stays open after the
        ' message.
        If lvPrj.SelectedIndices.Count > 0 Then
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("Keine Projektdatei selektiert",, "Projekt laden")
        End If
    End Sub

    Private Sub lvPrj_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Chr(13) is Enter, which runs the same selection check as the load button.
        If e.KeyChar = Chr(13) Then
            btnLaden_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes a modal form.
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
