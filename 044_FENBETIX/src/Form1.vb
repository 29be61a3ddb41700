''' <summary>
''' Runs Main when the form loads and keeps the window hidden unless DebugMode is nonzero,
''' refreshing status text boxes from shared fields on each timer tick. Closing the form sets
''' BeendenFlag, and the next tick ends the process; a button sends typed text to DebugMeldung.
''' </summary>
Public Class Form1
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Main()
        Me.Visible = False
        Me.Hide()
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        BeendenFlag = True
        ' Sets the shared flag that other code can read, then pauses 50 ms before the close
        ' completes.
        System.Threading.Thread.Sleep(50)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        TextBoxLZ.Text = LZ_DRANETRA.ToString + ":" + LZ_CALROZO.ToString
        TextBoxKanalNR.Text = IntKanalNR.ToString
        TextBox1.Text = StringInfo
        TextBox2.Text = glb_Info
        TextBox3.Text = writeReturn
        If DebugMode <> 0 Then
            Me.Visible = True
            Me.Show()
        Else
            Me.Hide()
            Me.Visible = False
        End If


        ' End stops the whole process at once, so no later tick or handler runs.
        If BeendenFlag = True Then
            End
        End If

    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Call ClearCB()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim eingabestring As String = ""
        eingabestring = InputBox("Eingabe Debugmeldung", , "Ein DebugTest")
        If eingabestring.Length > 0 Then
            DebugMeldung(eingabestring)
        End If

    End Sub
End Class
