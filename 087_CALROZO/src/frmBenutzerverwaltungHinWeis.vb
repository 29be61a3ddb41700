' Shows a small notice window with a 64-pixel icon for one of three modes, closing when the icon
' is clicked, when Timer1 ticks, or when the shared flag glbEingabeDialogeSchliessen turns True.
' Timer2 keeps pushing the window to the top. The flag is reset on construction and polled every
' 100 ms once the form has loaded. SetModus must run before the form is shown, because Load
' centres it using the size that SetModus sets.
Imports System

Public Class frmBenutzerverwaltungHinWeis


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Clears any earlier close request so the polling timer does not shut this new dialog at
        ' once.
        glbEingabeDialogeSchliessen = False

    End Sub

    Public Sub SetModus(ByVal Modus As Integer)

        Dim strPostfix As String = ""
        strPostfix = "_64.png"

        Dim Größe As Integer

        Try

            ' Any other mode keeps the current image, but the window is still sized.
            Select Case Modus
                Case 1 'Anmeldung ungültig
                    PictureBox1.Image = GetImageFromResource("PASSWORT_Anmeldung_ungültig" & strPostfix)
                Case 2 'Konto abgelaufen
                    PictureBox1.Image = GetImageFromResource("PASSWORT_Konto_abgelaufen" & strPostfix)
                Case 3 'Rechte eingeschränkt
                    PictureBox1.Image = GetImageFromResource("PASSWORT_Rechte_eingeschränkt" & strPostfix)
            End Select

            PictureBox1.Left = 2
            PictureBox1.Top = 2
            PictureBox1.Visible = True

            Größe = 64

            ' A 2-pixel margin on each side gives a width of 64 + 4 = 68. The height adds 20 more,
            ' giving 88.
            Me.Width = Größe + 4
            Me.Height = Größe + 4 + 20

            PictureBox1.Width = Größe
            PictureBox1.Height = Größe

        Catch ex As Exception

        Finally

        End Try

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Timer1.Enabled = False
        Timer2.Enabled = False
        Me.Close()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Timer1.Enabled = False
        Timer2.Enabled = False
        Me.Close()

    End Sub

    Private Sub frmBenutzerverwaltungHinWeis_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        Timer1.Enabled = False
        Timer2.Enabled = False
        VonAussenSchliessenUeberwachung.Enabled = False

        ' The image is detached before the picture box is disposed.
        PictureBox1.Image = Nothing
        PictureBox1.Dispose()

    End Sub

    Private Sub frmAnmeldungUngültig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Centres the form in the primary screen's working area using its current width and
        ' height.
        Me.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2)
        Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)

        'Das System kann Eingabedialoge schließen
        Me.VonAussenSchliessenUeberwachung.Interval = 100
        Me.VonAussenSchliessenUeberwachung.Enabled = True

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        Try

            Timer1.Enabled = False
            Timer2.Enabled = False
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try

            Me.BringToFront()

            ' Re-applies topmost placement at the current position on every tick.
            SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

        Catch ex As Exception

        End Try


    End Sub

    Private WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick

        ' The flag is not reset here, so other dialogs polling it close as well.
        If glbEingabeDialogeSchliessen = True Then
            Timer1.Enabled = False
            Timer2.Enabled = False
            VonAussenSchliessenUeberwachung.Enabled = False

            Me.Close()

        End If

    End Sub

End Class
