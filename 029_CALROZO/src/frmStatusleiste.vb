' Status bar form with two message buttons, a clock label and a blinking state driven by a
' separate timer field. Setting MeldungStehtAn or FehlerStehtAn to a different value calls
' StatusleisteTopMost and then replays a click on btnMeldung2 or btnMeldung, so the click handlers
' decide what the change means. A click while blinking stops the blinking. Otherwise, with neither
' flag set, the click raises OnPasswortVerwaltungClick when MyBenutzerverwaltung is True. The
' Blinken setter starts or stops m_timer and, on stopping, restores the btnMeldung image chosen by
' Grau.
Public Partial Class frmStatusleiste

    ''' <summary>
    ''' True while blinking; both click handlers branch on it, and only the Blinken setter changes
    ''' it, which keeps m_timer in step with it.
    ''' </summary>
    Private m_blinken As Boolean

    Private m_timer As System.Windows.Forms.Timer

    Private m_bBenutzer As Boolean
    Private m_grau As Boolean
    Private m_FehlerStehtAn As Boolean
    Private m_MeldungStehtAn As Boolean
    ''' <summary>
    ''' Flipped each time blinking is switched off and exposed read-only through BlinkStatus; it
    ''' starts False, so after the first switch-off it reads True.
    ''' </summary>
    Private m_blinkStatus As Boolean

    Public Property Online() As Boolean

    Private m_iHeight As Integer

    ''' <summary>
    ''' bmpVD and bmpVG are the images the Blinken setter restores in normal and grey mode; bmpInfo
    ''' is put on the clicked button when a click stops blinking.
    ''' </summary>
    Private bmpVD As Bitmap
    Private bmpVG As Bitmap
    Private bmpDR As Bitmap
    Private bmpDG As Bitmap

    Private bmpInfo As Bitmap
    Private bmpBenutzer As Bitmap

    Private EsStandmalEinFehlerAn As Boolean

    Private m_SuppressTopMost As Boolean

    Public Property SuppressTopMost() As Boolean
        Get
            Return Me.m_SuppressTopMost
        End Get
        Set(ByVal value As Boolean)
            Me.m_SuppressTopMost = value
        End Set
    End Property

    Public Delegate Sub OnPasswortVerwaltungClickEventHandler()
    Public Event OnPasswortVerwaltungClick As OnPasswortVerwaltungClickEventHandler

    Public Property MyBenutzerverwaltung() As Boolean


    ''' <summary>
    ''' Assigning the current value does nothing; a change calls StatusleisteTopMost and replays a
    ''' btnMeldung2 click, which stops blinking if active or else may raise the event or prompt for
    ''' the error list.
    ''' </summary>
    Public Property MeldungStehtAn() As Boolean
        Get
            Return Me.m_MeldungStehtAn
        End Get
        Set(ByVal value As Boolean)
            If Me.m_MeldungStehtAn <> value Then
                Me.m_MeldungStehtAn = value
                Me.StatusleisteTopMost()
                Me.btnMeldung2_Click(Me.btnMeldung2, New System.EventArgs())
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as MeldungStehtAn, but replays btnMeldung, whose handler has no error-list
    ''' prompt.
    ''' </summary>
    Public Property FehlerStehtAn() As Boolean
        Get
            Return Me.m_FehlerStehtAn
        End Get
        Set(ByVal value As Boolean)
            If m_FehlerStehtAn <> value Then
                m_FehlerStehtAn = value
                StatusleisteTopMost()
                btnMeldung_Click(btnMeldung, New System.EventArgs())
            End If
        End Set
    End Property

    Public ReadOnly Property BlinkStatus() As Boolean
        Get
            Return Me.m_blinkStatus
        End Get
    End Property

    ''' <summary>
    ''' Only stored here; the Blinken setter reads it when choosing the image to restore, so set it
    ''' before switching blinking off.
    ''' </summary>
    Public Property Grau() As Boolean
        Get
            Return Me.m_grau
        End Get
        Set(ByVal value As Boolean)
            Me.m_grau = value
        End Set
    End Property

    Public Property Blinken() As Boolean
        Set(ByVal value As Boolean)
            ' The guard keeps repeated assignments from re-toggling state; setting False twice in
            ' a row flips m_blinkStatus only once.
            If Me.m_blinken <> value Then
                Me.m_blinken = value
                Me.StatusleisteTopMost()
                If Me.m_blinken Then
                    Me.m_timer.Enabled = True
                Else
                    Me.m_timer.Enabled = False
                    If Me.m_grau Then
                        Me.btnMeldung.Image = Me.bmpVG
                    Else
                        Me.btnMeldung.Image = Me.bmpVD
                    End If
                    Me.m_blinkStatus = Not Me.m_blinkStatus
                End If
            End If
        End Set
        Get
            Return Me.m_blinken
        End Get
    End Property

    Private Sub frmStatusleiste_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub frmStatusleiste_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BlinkenEinAus(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnMeldung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMeldung.Click

        If Me.m_blinken Then
            Me.btnMeldung.Image = Me.bmpInfo
            ' The setter disables m_timer and then sets btnMeldung.Image again, to bmpVG or bmpVD
            ' according to Grau.
            Me.Blinken = False
        Else
            ' wenn kein Fehler, keine Meldung und kein Benutzer
            ' angemeldet ist, dann soll er die Passwortverwaltung
            ' in jedem Fall als Möglichkeit haben....

            If Not Me.m_MeldungStehtAn And Not Me.m_FehlerStehtAn Then
                If Me.MyBenutzerverwaltung = True Then
                    RaiseEvent OnPasswortVerwaltungClick()
                End If

            End If
        End If

    End Sub

    Private Sub btnMeldung2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMeldung2.Click

        If Me.m_blinken Then
            Me.picInfo.Show()
            Me.btnMeldung2.Image = Me.bmpInfo
            ' The Blinken setter only assigns btnMeldung.Image, so bmpInfo stays on btnMeldung2.
            Me.Blinken = False

        Else
            ' wenn kein Fehler, keine Meldung und kein Benutzer
            ' angemeldet ist, dann soll er die Passwortverwaltung
            ' in jedem Fall als Möglichkeit haben....

            If Not Me.m_MeldungStehtAn And Not Me.m_FehlerStehtAn Then
                If Me.MyBenutzerverwaltung = True Then
                    RaiseEvent OnPasswortVerwaltungClick()
                End If
            Else
                ' With a message or error pending, frmFehlerListe opens only if ShowMessage
                ' returns True.
                If MsgExtended.ShowMessage("Fehlermeldung", errormeldungen_anzeigen, "Möchten Sie die Fehlermeldungen anzeigen?", "ja", "nein") Then
                    frmFehlerListe.show()
                End If
            End If
        End If

    End Sub
    Private Sub picFehler_Click1(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the error list directly, without the prompt used in btnMeldung2_Click.
        frmFehlerListe.Show()
    End Sub

    Private Sub btnBenutzer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBenutzer.Click
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Timer1 is separate from m_timer; each tick writes Date.Now in the current culture's
        ' format, followed by " Uhr".
        lblDatumUhrzeit.Text = Date.Now & " Uhr"
    End Sub

    Private Sub frmStatusleiste_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Or evaluates both tests; any repaint hides the bar while either form is active, and
        ' nothing in this class shows it again.
        If (FrmActiveTest(frmLieferanten)) Or (FrmActiveTest(FrmGlobalePersonaldatenVerwalten)) Then
            Me.Visible = False
        End If
    End Sub

    Private Sub frmStatusleiste_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.StatusleisteTopMost()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

    End Sub

    Private Sub frmStatusleiste_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmStatusleiste_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' StatusleisteTopMost is skipped whenever a form named frmFehlerListe exists.
        If (Not FrmExists("frmFehlerListe")) Then
            Me.StatusleisteTopMost()
        End If
    End Sub

    Private Sub picFehler2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFehler2.Click
        ' btnMeldung2_Click ignores its sender, so passing Me behaves like a real btnMeldung2
        ' click.
        btnMeldung2_Click(Me, New System.EventArgs())
    End Sub

    Private Sub frmStatusleiste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    Private Sub StatusleisteTopMost()
    End Sub


End Class
