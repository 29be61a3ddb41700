Partial Public Class frmStatusleiste
    Inherits System.Windows.Forms.Form

#Region " Vom Designer generierter Code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Timer1 IsNot Nothing Then
            Timer1.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Zum Ändern kann das Windows Form-Designer verwendet werden. 
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.

    Friend WithEvents btnMeldung2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnMeldung As System.Windows.Forms.PictureBox             'Blinkt rot ->Hinweis auf Meldungen, die noch nicht quittiert sind
    Friend WithEvents picFehler As System.Windows.Forms.PictureBox              'Device ist online/offline
    Friend WithEvents btnBenutzer As System.Windows.Forms.PictureBox            'Startet Benutzerverwaltung
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblDatumUhrzeit As System.Windows.Forms.Label
    Friend WithEvents picFehler2 As System.Windows.Forms.PictureBox
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox                'Zeigt Infodialog an
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.btnMeldung2 = New System.Windows.Forms.PictureBox
        Me.btnMeldung = New System.Windows.Forms.PictureBox
        Me.picFehler = New System.Windows.Forms.PictureBox
        Me.btnBenutzer = New System.Windows.Forms.PictureBox
        Me.lblDatumUhrzeit = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.lblUserName = New System.Windows.Forms.Label
        Me.picFehler2 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'picInfo
        '
        Me.picInfo.Location = New System.Drawing.Point(4, 2)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(20, 19)
        '
        'btnMeldung2
        '
        Me.btnMeldung2.Location = New System.Drawing.Point(88, 1)
        Me.btnMeldung2.Name = "btnMeldung2"
        Me.btnMeldung2.Size = New System.Drawing.Size(20, 18)
        '
        'btnMeldung
        '
        Me.btnMeldung.Location = New System.Drawing.Point(88, 1)
        Me.btnMeldung.Name = "btnMeldung"
        Me.btnMeldung.Size = New System.Drawing.Size(20, 20)
        Me.btnMeldung.Visible = False
        '
        'picFehler
        '
        Me.picFehler.Location = New System.Drawing.Point(26, 1)
        Me.picFehler.Name = "picFehler"
        Me.picFehler.Size = New System.Drawing.Size(20, 20)
        '
        'btnBenutzer
        '
        Me.btnBenutzer.Location = New System.Drawing.Point(56, 1)
        Me.btnBenutzer.Name = "btnBenutzer"
        Me.btnBenutzer.Size = New System.Drawing.Size(20, 19)
        Me.btnBenutzer.Visible = False
        '
        'lblDatumUhrzeit
        '
        Me.lblDatumUhrzeit.Location = New System.Drawing.Point(200, 2)
        Me.lblDatumUhrzeit.Name = "lblDatumUhrzeit"
        Me.lblDatumUhrzeit.Size = New System.Drawing.Size(104, 16)
        Me.lblDatumUhrzeit.Text = "Datum"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(112, 2)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(88, 16)
        Me.lblUserName.Text = "U:?"
        '
        'picFehler2
        '
        Me.picFehler2.Location = New System.Drawing.Point(26, 1)
        Me.picFehler2.Name = "picFehler2"
        Me.picFehler2.Size = New System.Drawing.Size(20, 20)
        '
        'frmStatusleiste
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(310, 25)
        Me.ControlBox = False
        Me.Controls.Add(Me.picFehler2)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.lblDatumUhrzeit)
        Me.Controls.Add(Me.btnBenutzer)
        Me.Controls.Add(Me.btnMeldung)
        Me.Controls.Add(Me.btnMeldung2)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.picFehler)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
