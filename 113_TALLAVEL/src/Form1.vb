''' <summary>
''' Debug-Fenster des Treibers. Beim Laden startet es Main; sichtbar nur, solange CALROZO "showdebugwindow" setzt.
''' Show/HideDebugWindow kommen aus dem Bearbeitungs-Thread, der Timer übernimmt sie im Fenster-Thread.
''' </summary>
Public Class Form1
    Inherits Form
    Public Shared allowVisible As Boolean = False
    Private WithEvents Timer1 As New Timer With {.Interval = 500, .Enabled = True}
    Private TextBox1 As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}

    Public Shared Sub ShowDebugWindow()
        allowVisible = True
    End Sub

    Public Shared Sub HideDebugWindow()
        allowVisible = False
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "DRANETRA_EXE 104 SAP NCo"
        Size = New Size(800, 500)
        Controls.Add(TextBox1)
        Main()
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        BeendenFlag = True
        System.Threading.Thread.Sleep(50)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Visible = allowVisible
        If Visible Then TextBox1.Text = "Server: " & ServerState & " (" & ServerStateInt & ")  Inbound: " & ServerInboundCount & vbCrLf & resString & vbCrLf & DEBUG_Infos
        If BeendenFlag = True Then End
    End Sub
End Class
