''' <summary>
''' Shows and changes the CALLARO_Lock environment variable as HardLock or SoftLock through a combo
''' box. On load, GetCALLAROLock reads the variable and selects the matching item; the button runs
''' SetCALLAROLock, which writes the current selection back. Both methods check machine scope before
''' user scope, so reads and writes agree on where the value lives.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs at load so the combo box shows the stored setting before the button can write it
        ' back.
        Call GetCALLAROLock()
    End Sub

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim strMessage As String = "LANNETEC GmbH" & Constants.vbCrLf & "Musterweg 1" & Constants.vbCrLf & "D-00000 Musterstadt"
        MsgBox(strMessage, MsgBoxStyle.Information, Me.Text)
        strMessage = Nothing
    End Sub

    Private Sub btnLanneTecDotNet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLanneTecDotNet.Click
        Call SetCALLAROLock()
    End Sub

    Private Sub GetCALLAROLock()
        Dim strValue As String = Nothing

        Dim blnIsHard As Boolean = False
        ' Only a value equal to "HardLock", ignoring case, selects HardLock; for example,
        ' "hardlock" does too. No value, any other text, or an exception while reading selects
        ' SoftLock.
        Try
            strValue = System.Environment.GetEnvironmentVariable("CALLARO_Lock", EnvironmentVariableTarget.Machine)
            If strValue Is Nothing Then
                strValue = System.Environment.GetEnvironmentVariable("CALLARO_Lock", EnvironmentVariableTarget.User)
            End If
            If Not strValue Is Nothing Then
                If String.Compare(strValue, "HardLock", True) = 0 Then
                    blnIsHard = True
                End If
            End If
        Catch ex As Exception
            blnIsHard = False
        Finally
            strValue = Nothing
        End Try
        If blnIsHard Then
            cmbLanneTecDotNet.SelectedItem = "HardLock"
        Else
            cmbLanneTecDotNet.SelectedItem = "SoftLock"
        End If
    End Sub

    Private Sub SetCALLAROLock()
        Dim strNewValue As String = Nothing
        Dim strOldValue As String = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor
            ' With nothing selected, strNewValue stays Nothing, and passing Nothing to
            ' SetEnvironmentVariable deletes the variable in that scope; the message then shows
            ' ''.
            If Not cmbLanneTecDotNet.SelectedItem Is Nothing Then
                strNewValue = cmbLanneTecDotNet.SelectedItem.ToString
            End If
            ' The machine scope is written only when a machine value already exists, so the new
            ' choice lands where GetCALLAROLock reads first.
            strOldValue = System.Environment.GetEnvironmentVariable("CALLARO_Lock", EnvironmentVariableTarget.Machine)
            If Not strOldValue Is Nothing Then
                ' Writing machine scope can throw without enough rights; the Catch shows that
                ' message instead of the success box.
                System.Environment.SetEnvironmentVariable("CALLARO_Lock", strNewValue, EnvironmentVariableTarget.Machine)
            Else
                System.Environment.SetEnvironmentVariable("CALLARO_Lock", strNewValue, EnvironmentVariableTarget.User)
            End If
            MsgBox("CALLARO_Lock set to '" & strNewValue & "'", MsgBoxStyle.Information, Me.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            strOldValue = Nothing
            strNewValue = Nothing
            ' Runs on success and failure alike, so the wait cursor never stays set.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
