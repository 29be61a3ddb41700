''' <summary>
''' A debug window whose timer polls shared global strings, prepends each to a text box so the
''' newest text is on top, and then empties the source so each message appears once. Each tick also
''' shows or hides the form to match ShowDebugWindow. While the form is hidden, the buffers are
''' thrown away rather than kept. Form visibility and CheckBox1 together decide cFlexC.DebugFlag.
''' Closing the form, or BeendenFlag being set, ends the whole process with End.
''' </summary>
Public Class frm_Debug
    Private lastAuftragNr As Integer = 0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Main()
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' End stops the entire application, not just this form, so the flag is raised first and a
        ' 50 ms pause follows before the process is torn down.
        BeendenFlag = True
        Threading.Thread.Sleep(50)

        End
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Visibility is decided here, on every tick, so callers only set ShowDebugWindow and never
        ' call Show or Hide themselves.
        If ShowDebugWindow Then
            If Me.Visible = False Then Me.Show()
        Else
            If Me.Visible Then Me.Hide()
        End If

        If Me.Visible Then
            If OfflineMode Then
                If Not B_offlineMode.Visible Then
                    B_offlineMode.Visible = True
                End If
            Else
                If B_offlineMode.Visible Then
                    B_offlineMode.Visible = False
                End If
            End If


            TextBoxLZ.Text = LZ_DRANETRA.ToString + ":" + LZ_CALROZO.ToString
            TextBoxKanalNR.Text = IntKanalNR.ToString + "/ " & m_Masterauftragszähler

            TextBox1.Text = StringInfo


            ' Each source is emptied right after it is copied, so the next tick adds only text
            ' that arrived since then.
            If Debug_infos.Length > 0 Then
                TextBox2.Text = Debug_infos + vbNewLine + TextBox2.Text
                Debug_infos = ""
            End If
            If cFlexC.DebugString.Length > 0 Then
                TextBox2.Text = cFlexC.DebugString + vbNewLine + TextBox2.Text
                cFlexC.DebugString = ""
            End If


            If DRANETRA_DEBUG.Length > 0 Then
                ' No newline is added here, so DRANETRA_DEBUG must carry its own line breaks.
                TextBox6.Text = DRANETRA_DEBUG + TextBox6.Text
                DRANETRA_DEBUG = ""
            End If

            If resString.Length > 0 Then
                TextBox5.Text = resString + vbNewLine + TextBox5.Text
                resString = ""
            End If


            If glb_Info.Length > 0 Then
                TextBox2.Text = glb_Info + vbNewLine + TextBox2.Text
            End If
            glb_Info = ""

            ' Because new text is prepended, Remove(50000) keeps the newest part; for example,
            ' 60001 characters become 50000, dropping the oldest 10001. The gap between the limits
            ' means trimming does not happen on every tick.
            If TextBox2.Text.Length > 60000 Then
                TextBox2.Text = TextBox2.Text.Remove(50000)
            End If
            If TextBox5.Text.Length > 32000 Then
                TextBox5.Text = TextBox5.Text.Remove(20000)
            End If
            If TextBox6.Text.Length > 32000 Then
                TextBox6.Text = TextBox6.Text.Remove(20000)
            End If

        Else
            ' While hidden, these buffers are dropped so no backlog floods the boxes on the next
            ' show; cFlexC.DebugString is not cleared here.
            Debug_infos = ""
            DRANETRA_DEBUG = ""
            resString = ""
            glb_Info = ""
        End If


        ' BeendenFlag can also be set outside this form, so the timer ends the process as well.
        If BeendenFlag Then
            End
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        TextBox2.Text = ""
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TextBox5.Text = ""
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        TextBox6.Text = ""
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Clipboard.SetText throws on an empty string, hence the length check.
        If TextBox2.Text.Length > 0 Then Clipboard.SetText(TextBox2.Text)
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If TextBox5.Text.Length > 0 Then Clipboard.SetText(TextBox5.Text)
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If TextBox6.Text.Length > 0 Then Clipboard.SetText(TextBox6.Text)
    End Sub

    Private Sub frm_Debug_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' DebugFlag is on only while the form is visible and CheckBox1 is checked; hiding always
        ' switches it off.
        If Me.Visible Then
            If CheckBox1.Checked Then
                cFlexC.DebugFlag = True
            Else
                cFlexC.DebugFlag = False
            End If
        Else
            cFlexC.DebugFlag = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            cFlexC.DebugFlag = True
        Else
            cFlexC.DebugFlag = False
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The message is sent only while the server state is Play; otherwise the click does
        ' nothing.
        If cFlexC.ServerState = cFlexC.eServerState.Play Then
            mFlexC.SendMessage(2, 0)
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If cFlexC.ServerState = cFlexC.eServerState.Play Then
            mFlexC.SendMessage(1, 0)
        End If
    End Sub
End Class
