' Runs Main when the form loads, then each Timer1 tick copies shared module state into text boxes.
' In debug mode the form is shown and pending EXLog and DebugTxt text moves into TextBox2 and
' TextBox3. Otherwise the form is hidden and that text is written to the log file or dropped.
' Closing the form flushes TextBox2 and sets BeendenFlag, which the next tick turns into a process
' exit.
Imports GHFunctions
Imports RENSALIA.Mod_DRANETRA
Imports System.Text

Partial Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Main()


    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Whatever is left in TextBox2 is appended to the same day-and-hour file the timer writes
        ' to, but only when debug mode and logging are both on.
        If DebugModeDRANETRA AndAlso DRANETRA_Protokoll AndAlso TextBox2.Text.Length > 0 Then
            Using mw As New IO.StreamWriter("C:\\Temp\RENSALIA_Log_" + Date.Now.Day.ToString() + "_" + Date.Now.Hour.ToString() + ".txt", True, System.Text.Encoding.UTF8)
                mw.WriteLine(TextBox2.Text)
            End Using
            TextBox2.Text = ""
        End If

        BeendenFlag = True
        mb1.Disconnect()

        System.Threading.Thread.Sleep(50)


    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        TextBoxLZ.Text = LZ_DRANETRA.ToString() + ":" + LZ_CALROZO.ToString()
        TextBoxKanalNR.Text = IntKanalNR.ToString()
        TextBox1.Text = glb_Info

        If DebugModeDRANETRA Then

            Me.Show()

            ' New text is prepended, so the newest lines stay on top, and clearing EXLog keeps any
            ' entry from being shown twice.
            TextBox2.Text = EXLog + TextBox2.Text
            EXLog = ""

            ' Past 10000 characters the box is appended to the hourly file and then emptied. When
            ' DRANETRA_Protokoll is off, that text is dropped. The file name holds only the day of
            ' month and the hour.
            If (TextBox2.Text.Length > 10000) Then
                If DRANETRA_Protokoll Then
                    Using mw As New IO.StreamWriter("C:\\Temp\RENSALIA_Log_" + Date.Now.Day.ToString() + "_" + Date.Now.Hour.ToString() + ".txt", True, System.Text.Encoding.UTF8)
                        mw.WriteLine(TextBox2.Text)
                    End Using
                End If
                TextBox2.Text = ""
            End If

            ' Past 20000 characters TextBox3 is simply emptied, and nothing of it is saved.
            If (TextBox3.Text.Length > 20000) Then
                TextBox3.Text = ""
            End If

            TextBox3.Text = DebugTxt + TextBox3.Text
            DebugTxt = ""


        Else

            Me.Hide()
            ' While hidden, EXLog goes to the file only when logging is on, and DebugTxt is
            ' discarded in both branches.
            If DRANETRA_Protokoll Then
                If EXLog.Length > 0 Then
                    Using mw As New IO.StreamWriter("C:\\Temp\RENSALIA_Log_" + Date.Now.Day.ToString() + "_" + Date.Now.Hour.ToString() + ".txt", True, System.Text.Encoding.UTF8)
                        mw.WriteLine(EXLog)
                        EXLog = ""
                    End Using
                End If
                DebugTxt = ""
            Else
                EXLog = ""
                DebugTxt = ""
            End If


        End If


        ' BeendenFlag is set on close, and End stops the whole process after calling Disconnect a
        ' second time.
        If BeendenFlag Then
            mb1.Disconnect()
            End
        End If

    End Sub


End Class
