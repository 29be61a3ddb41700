Imports System.ComponentModel
Public Class frm_ScriptDebug

    Public Modus As Integer

    ''' <summary>
    ''' Empties the shared queue DEBUGMeldungen under a lock on the queue itself, so the queue
    ''' cannot change while it is being drained if other code also locks it while enqueuing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            'Immer nach neuen Meldungen sehen, wenn genug CPU-Zeit da war
            SyncLock DEBUGMeldungen

                Do While DEBUGMeldungen.Count > 0

                    ' Each message goes in at index 0, so the newest is always at the top and the
                    ' oldest at the bottom.
                    lBoxMeldungen.Items.Insert(0, DEBUGMeldungen.Dequeue)

                    If lBoxMeldungen.Items.Count > MaxDEBUGMeldungen Then
                        ' The oldest entry is dropped from the bottom, keeping the list near
                        ' MaxDEBUGMeldungen.
                        lBoxMeldungen.Items.RemoveAt(lBoxMeldungen.Items.Count - 1)
                    End If

                Loop

            End SyncLock

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' While Timer1 is off, messages stay in the queue and appear together on the next tick
        ' after resuming.
        Timer1.Enabled = Not Timer1.Enabled
        If Timer1.Enabled Then Button1.Text = "Pause" Else Button1.Text = "Debug"
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try

            If Me.Visible Then
                ' Sets the window topmost again on every tick, at its current position, but only
                ' while it is visible.
                SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frm_ScriptDebug_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stops both timers and re-enables the status bar, which Load turned off.
        Timer1.Enabled = False
        Timer2.Enabled = False
        StaTUSleisteEnable(True)
    End Sub

    Private Sub frm_ScriptDebug_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Places the window 5 pixels in from the desktop origin.
        Me.Left = glb_DesktopX + 5
        Me.Top = glb_DesktopY + 5
        StaTUSleisteEnable(False)   ' das Fenster steht oben links, wo die Statusleiste liegt
    End Sub

    Private Sub frm_ScriptDebug_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Try

            lBoxMeldungen.Top = Button1.Top + Button1.Height + 2
            lBoxMeldungen.Height = Me.ClientSize.Height - lBoxMeldungen.Top
            lBoxMeldungen.Left = 0
            lBoxMeldungen.Width = Me.ClientSize.Width

            ' The limit comes from the list height by integer division, for example a height of
            ' 275 gives 275 \ 9 = 30 messages.
            MaxDEBUGMeldungen = lBoxMeldungen.Height \ 9
        Catch ex As Exception

        End Try

        ' This check runs outside the Try, so the limit is never below 1, even if the layout code
        ' throws.
        If MaxDEBUGMeldungen < 1 Then MaxDEBUGMeldungen = 1

    End Sub

    Private Sub lBoxMeldungen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lBoxMeldungen.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Then
            If Not lBoxMeldungen.SelectedItem Is Nothing Then
                ' Shows the full text of the selected message in a box, the same as Button2 does.
                MsgBox(lBoxMeldungen.SelectedItem.ToString())
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not lBoxMeldungen.SelectedItem Is Nothing Then
            MsgBox(lBoxMeldungen.SelectedItem.ToString())
        End If
    End Sub
End Class
