' Manages the main form's scan controls: buttons are disabled and progress is shown during a scan,
' then re-enabled afterwards. Helper classes take their inputs, Owner included, through public
' fields that must be set before their parameterless method updates that form.
Partial Class frm_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The progress bar and its label are shown here, but EnableScanControls does not hide them
    ''' again.
    ''' </summary>
    Private Sub DisableScanControls()
        B_Rescan.Enabled = False
        B_exportScan.Enabled = False
        B_importScan.Enabled = False
        L_CurrentScan.Text = "Current scan:"
        ProgressBar1.Visible = True
        L_Progress.Visible = True
    End Sub

    Private Sub EnableScanControls()
        B_Rescan.Enabled = True
        B_exportScan.Enabled = True
        B_importScan.Enabled = True
    End Sub

    Friend NotInheritable Class ConnectionStateUpdater
        Public IsConnected As Boolean
        Public Owner As frm_main

        ''' <summary>
        ''' Import stays visible in both states; only Rescan and Export follow the connection.
        ''' </summary>
        Friend Sub ApplyConnectionState()
            If IsConnected Then
                Owner.B_Connect.Image = My.Resources.Style_4_Grün_32px
                Owner.B_Rescan.Visible = True
                Owner.B_exportScan.Visible = True
                Return
            End If
            Owner.B_Connect.Image = My.Resources.Style_4_Rot_32px
            Owner.B_Rescan.Visible = False
            Owner.B_exportScan.Visible = False
        End Sub
    End Class

    Friend NotInheritable Class DebugLogWriter
        Public Message As String
        Public Owner As frm_main

        Friend Sub AppendDebugMessage()
            ' Two line breaks leave a blank line between successive messages.
            Owner.TB_Debug.AppendText(Message & vbCrLf & vbCrLf)
        End Sub
    End Class

    Friend NotInheritable Class ProgressUpdateArgs
        Public CurrentProgress As Integer
        Public ScanTotal As Integer
        Public MinimumProgress As Integer
        Public Owner As frm_main

        Friend Sub UpdateProgress()
            ' Value is assigned first, so it must fit the bar's existing range.
            Owner.ProgressBar1.Value = CurrentProgress
            Owner.L_Progress.Text = CStr(CurrentProgress) & "/" & CStr(ScanTotal)
            ' Limits of zero or less keep the existing bounds; for example, 5 of 20 shows 5/20 and
            ' sets Maximum to 20.
            If MinimumProgress > 0 AndAlso Owner.ProgressBar1.Minimum <> MinimumProgress Then
                Owner.ProgressBar1.Minimum = MinimumProgress
            End If
            If ScanTotal > 0 AndAlso Owner.ProgressBar1.Maximum <> ScanTotal Then
                Owner.ProgressBar1.Maximum = ScanTotal
            End If
        End Sub
    End Class
End Class
