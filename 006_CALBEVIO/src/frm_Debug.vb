' Hosts a debug window for the module started from the load handler. On each timer tick it mirrors
' shared status variables and moves buffered debug strings into its text boxes. Each buffer is
' appended and then emptied, so its text appears once, and while the window is hidden the buffers
' are emptied without being shown. The shared ShowDebugWindow flag decides visibility, and
' BeendenFlag ends the process whether it was set by closing the form or elsewhere. Buttons clear
' or copy individual log boxes.
Imports Renci.SshNet
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Threading
Public Class frm_Debug
    Dim Debug_Flag As Boolean
    Dim lastAuftragNr As Integer = 0
    ''' <summary>
    ''' Mod_DRANETRA.Main runs inside the form's Load event, so the form already exists when that
    ''' startup code runs.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Mod_DRANETRA.Main()
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The flag is set before the 250 ms pause so the timer check and any other reader can see
        ' it before End terminates the process.
        BeendenFlag = True
        Thread.Sleep(250)
        End
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        'bei geänderter Variable DebugAnzeigen einblenden
        If ShowDebugWindow Then
            'wurde das Debug Fenster ausgeblendet, blende es wieder ein
            If Me.Visible = False Then
                Me.Show()
            End If
        Else
            'wenn nicht, dann DebugFenster ausblenden
            If Me.Visible = True Then
                Me.Hide()
            End If

        End If
        ' Status fields are refreshed only while the form is visible.
        If Me.Visible Then
            TextBoxLZ.Text = LZ_DRANETRA.ToString & ":" & LZ_CALROZO.ToString
            TextBoxKanalNR.Text = IntKanalNR.ToString & "/ " & m_Masterauftragszähler

            TextBox1.Text = StringInfo

            'Debug ausgabe
            '3. Debug Info ins Debug Info Fenster anfügen
            If Debug_infos.Length > 0 Then
                ' Null characters are replaced with spaces before appending, and the buffer is
                ' then emptied so the next tick adds only new text.
                TextBox2.AppendText(vbCrLf & Debug_infos.Replace(Chr(0), " "))
                Debug_infos = ""
            End If

            If DebugString.Length > 0 Then
                TextBox2.AppendText(vbCrLf & DebugString.Replace(Chr(0), " "))
                DebugString = ""
            End If

            If Command_Debug.Length > 0 Then
                TextBox3.AppendText(vbCrLf & Command_Debug.Replace(Chr(0), " "))
                Command_Debug = ""
            End If

            If DRANETRA_DEBUG.Length > 0 Then
                TextBox6.AppendText(vbCrLf & DRANETRA_DEBUG.Replace(Chr(0), " "))
                DRANETRA_DEBUG = ""
            End If
            If resString.Length > 0 Then
                TextBox5.AppendText(vbCrLf & resString.Replace(Chr(0), " "))
                resString = ""
            End If

            'wenn zu viel da, schmeiss den Anfang raus
            If TextBox2.Text.Length > 100000 Then
                TextBox2.Text = TextBox2.Text.Substring(15000)
            End If
            If TextBox5.Text.Length > 100000 Then
                TextBox5.Text = TextBox5.Text.Substring(15000)
            End If
            If TextBox3.Text.Length > 100000 Then
                TextBox3.Text = TextBox3.Text.Substring(15000)
            End If
            If TextBox6.Text.Length > 100000 Then
                TextBox6.Text = TextBox6.Text.Substring(15000)
            End If
        Else
            ' While the window is hidden the buffers are discarded, so they do not grow and old
            ' text is not shown when it reappears.
            Debug_infos = ""
            DRANETRA_DEBUG = ""
            resString = ""
            glb_Info = ""
            Command_Debug = ""
            DebugString = ""
        End If

        ' Ends the process on the first tick after BeendenFlag is set, even if the form is hidden.
        If BeendenFlag = True Then
            End
        End If

    End Sub

    ''' <summary>
    ''' Clears only the general debug log box, leaving the shared buffers untouched.
    ''' </summary>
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
        ' Clipboard.SetText throws on an empty string, so the copy is skipped when the box is
        ' empty.
        If TextBox2.Text.Length > 0 Then Clipboard.SetText(TextBox2.Text)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If TextBox5.Text.Length > 0 Then Clipboard.SetText(TextBox5.Text)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If TextBox6.Text.Length > 0 Then Clipboard.SetText(TextBox6.Text)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox3.Text.Length > 0 Then Clipboard.SetText(TextBox3.Text)
    End Sub
End Class
