''' <summary>
''' Shows a window with a web browser and a text box, which Timer1 keeps forcing to the top and
''' foreground while it is open. Load sets glb_MeldeSystemInfoFensterOffen and the icon, Closing
''' clears the flag and stops the timer, and a click on the form or Esc closes the window.
''' </summary>
Public Class frmMeldeSystemHilfe

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Call ShowMeOnTop()
    End Sub

    ''' <summary>
    ''' Sets topmost, brings the form forward, activates it and makes it the foreground window on
    ''' every tick. Any failure is ignored until the next tick.
    ''' </summary>
    Sub ShowMeOnTop()
        Try

            Call SetActiveWindowPos(Me.Handle, HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

            Me.BringToFront()

            SetActiveWindow(Me.Handle.ToInt32)

            SetForegroundWindow(Me.Handle)
            ShowWindow(Me.Handle, 1)
        Catch ex As Exception

        End Try
    End Sub

    Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

     
    End Sub


    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Me.BringToFront()
    End Sub

    Private Sub frmMeldeSystemHilfe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Close()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.MButton Then
            Call Me.Close()

        End If
    End Sub

    Private Sub frmMeldeSystemHilfe_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cleared here so every close path marks the window as no longer open, and the timer stops
        ' calling ShowMeOnTop on a closing form.
        glb_MeldeSystemInfoFensterOffen = False
        Me.Timer1.Enabled = False

    End Sub

    Private Sub frmMeldeSystemHilfe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Timer1.Enabled = False
            Call Me.Close()

        End If
    End Sub

    Private Sub frmMeldeSystemHilfe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set on load so other code can tell the window is open.
        glb_MeldeSystemInfoFensterOffen = True
        [Global].SetIcon(Me)
    End Sub

    Private Sub frmMeldeSystemHilfe_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    End Sub
End Class
