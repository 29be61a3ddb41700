''' <summary>
''' Modal OK/Cancel dialog that shows a decimal value centred over the form fr. While it is open, it
''' sets the shared flag RemoteBildSteuerungAus to True and restores the saved value on closing. A
''' 100 ms timer polls glbEingabeDialogeSchliessen, so other code can close the dialog with Cancel.
''' Load clears that flag so that an earlier request does not close the dialog at once.
''' </summary>
Public Class frmMaxÄnd
    Public Sub New(ByVal Wert As Decimal)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        lblWert.Text = Wert.ToString

        'Add any initialization after the InitializeComponent() call
    End Sub
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer

    Private Sub btnOK_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Stops Timer1 so it no longer pushes the window to the top while the dialog ends.
        Timer1.Enabled = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub btnESC_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnESC.Click
        Timer1.Enabled = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmMaxÄnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If MouseUnsichtbar Then
            ShowCursor(0)
        End If

        ' CInt rounds the offset, e.g. fr.Width 801 and Me.Width 300 give 250.5, which rounds to
        ' 250.
        Me.Location = New Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))
        ' Saved so that Closing and the external-close path can put back the caller's setting.
        m_RemoteBildSteuerungAus = RemoteBildSteuerungAus
        RemoteBildSteuerungAus = True

        SetIcon(Me)
        glbEingabeDialogeSchliessen = False

        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    Dim m_RemoteBildSteuerungAus As Boolean
    ''' <summary>
    ''' Closing runs on every way out, so the flag is restored even when the window is closed
    ''' directly.
    ''' </summary>
    Private Sub frmNumerisch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        VonAussenSchliessenUeberwachung.Enabled = False
        RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.BringToFront()
        ' SWP_NOMOVE and SWP_NOSIZE make the call change only the Z-order, keeping the window
        ' topmost.
        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_SHOWWINDOW)
    End Sub
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            VonAussenSchliessenUeberwachung.Enabled = False
            Timer1.Enabled = False
            RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
            ' Closing runs afterwards and restores the flag again with the same saved value, so no
            ' harm is done.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub
End Class
