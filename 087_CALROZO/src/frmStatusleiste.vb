''' <summary>
''' A floating status bar spans the primary screen's width and shows a message button, a pair of
''' connection icons, a user button, an info icon, the user name and the date and time. The
''' constructor scales every control by a factor taken from the screen height and loads either the
''' large or the small bitmap set to match. The Grau, Blinken, FehlerStehtAn and MeldungStehtAn
''' setters decide which images show and whether the form is shown or hidden; m_timer flips
''' btnMeldung's visibility once OnLoad has given it an interval and a handler. Timer1_Tick
''' refreshes the clock and user name and repeatedly brings the bar forward through
''' StatusleisteTopMost, which does nothing while SuppressTopMost is set. Clicks open the message
''' list or log viewer, the online-status form or the version info, or raise
''' OnPasswortVerwaltungClick.
''' </summary>
Public Class frmStatusleiste

    Private m_blinken As Boolean = False
    ''' <summary>
    ''' Has no interval and no handler until OnLoad sets 500 ms and attaches BlinkenEinAus, so
    ''' enabling it earlier has no visible effect. The Blinken setter starts and stops it, and the
    ''' Closed handler disposes of it.
    ''' </summary>
    Dim m_timer As New Timer               'Timer zur Realisierung des Blinkens des Meldebutton 
    Private m_bBenutzer As Boolean = False 'Benutzer?
    Private m_grau As Boolean              'Kontrolliert Farbe des mdlBoutonButton; von blinken abhängig
    Private m_FehlerStehtAn As Boolean     'Kontrolliert Farbe des mdlBoutonButton; von blinken abhängig
    Private m_MeldungStehtAn As Boolean    'Kontrolliert Farbe des mdlBoutonButton; von blinken abhängig
    ''' <summary>
    ''' True while a blink tick has hidden btnMeldung. It is reset to False when blinking stops, and
    ''' BlinkStatus exposes it.
    ''' </summary>
    Private m_blinkStatus As Boolean       'Damit Button auch in unsichtbarem Zustand bleibt, auch wenn sichtbarkeit nicht im Blinktimer gesetzt wird
    ''' <summary>
    ''' Starts at 22 and is scaled once in the constructor. Activated and OnLoad apply it as the
    ''' form height.
    ''' </summary>
    Private m_iHeight As Integer = 22      'Höhe der Leiste
    ''' <summary>
    ''' Each bitmap field is filled in the constructor from the large or small resource set and
    ''' cleared on close. VG goes to picFehler, VD to picFehler2, and DG or DR to btnMeldung,
    ''' depending on Grau.
    ''' </summary>
    Private bmpVD As Bitmap
    Private bmpVG As Bitmap
    Private bmpDR As Bitmap
    Private bmpDG As Bitmap
    Private bmpInfo As Bitmap
    Private bmpBenutzer As Bitmap

    Private EsStandmalEinFehlerAn As Boolean 'nur wenn ein Fehler aktiv ist, wurde das Toolbarsymbol angezeigt.
    ''' <summary>
    ''' The getter returns MN2 as it stands; the form keeps no online state of its own.
    ''' </summary>
    Public Property Online() As Boolean
        Get
            ' online wie im Statusfenster: Schreibaufträge gehen an die Kanäle (MN2)
            Return MN2
        End Get
        Set(ByVal Value As Boolean)
            If (Value = True) Then
                Return
          
            End If
        End Set
    End Property
    Private m_SuppressTopMost As Boolean 'verhindert, daß bei Netzwerkfehlern  permanent die Statusleiste im Vordergrund angezeigt wird

    ''' <summary>
    ''' Only StatusleisteTopMost reads this flag, so while it is True none of the error, message or
    ''' top-most paths can show the bar or bring it forward. Direct Show calls elsewhere are not
    ''' affected.
    ''' </summary>
    Public Property SuppressTopMost() As Boolean
        Get
            Return m_SuppressTopMost
        End Get
        Set(ByVal Value As Boolean)
            If (Value <> m_SuppressTopMost) Then
                m_SuppressTopMost = Value
        
            End If
        End Set
    End Property

    Sub New()

        MyBase.New()
        InitializeComponent()
        ' Runs before the bitmaps are loaded, so btnMeldung gets its image once they are loaded below.
        Me.Grau = True
        ' This assignment goes through the setter: False shows picFehler, hides picFehler2 and
        ' hides the form.
        Me.FehlerStehtAn = False
        m_SuppressTopMost = False
        'Die Bildschirmaufloesung bestimmen und die Groeﬂe des Informations-Frames anpassen
        'Hohe Aufloesung: groesseres Frame
        ' Zwar fusst alles hier auf einer Höhe von 22 Pixeln, aber die Abfrage der Auflösung wird nach Kriterium 240 vorgenommen... Was immer das genau bedeutet,
        ' denn bei 240 Pixel ist die Höhe dann doch 50...
        ' Besser ist einfach Screen.PrimaryScreen.Bounds.Height womit man genau weiss welche Höhe vorhanden ist
        Dim iScreenHoehe As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Dim iScreenBreite As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        ' The bar starts at full screen width; OnLoad later narrows it to the runtime form's width
        ' if that is smaller.
        Me.Width = iScreenBreite

        ' The factor is the screen height divided by 240. The first cap is 50/22, about 2.27, and
        ' the second cap of 2 lies below it, so the effective ceiling is 2. Example: 1080 pixels
        ' gives 4.5, capped to 2, so the height is 44. 360 pixels gives 1.5 and a height of 33.
        ' Screens under 240 pixels shrink the bar.
        Dim dFaktor As Double = iScreenHoehe / 240
        If dFaktor > (50 / m_iHeight) Then
            dFaktor = 50 / m_iHeight
        End If
        If dFaktor > 2 Then
            dFaktor = 2
        End If
        ' Assigning the Double to an Integer rounds it. For example, a factor of 1.1 gives 24.2,
        ' stored as 24. The sizes and positions below are rounded the same way.
        m_iHeight = dFaktor * m_iHeight
        ' picInfo is resized but keeps its designer location, unlike the other controls, which are
        ' also moved.
        Me.picInfo.Size = New Size(dFaktor * Me.picInfo.Width, dFaktor * Me.picInfo.Height)
        Me.picFehler.Size = New Size(dFaktor * Me.picFehler.Width, dFaktor * Me.picFehler.Height)
        Me.picFehler.Location = New Point(dFaktor * Me.picFehler.Left, dFaktor * Me.picFehler.Top)
        Me.picFehler2.Size = New Size(dFaktor * Me.picFehler2.Width, dFaktor * Me.picFehler2.Height)
        Me.picFehler2.Location = New Point(dFaktor * Me.picFehler2.Left, dFaktor * Me.picFehler2.Top)

        Me.btnBenutzer.Size = New Size(dFaktor * Me.btnBenutzer.Width, dFaktor * Me.btnBenutzer.Height)
        Me.btnBenutzer.Location = New Point(dFaktor * Me.btnBenutzer.Left, dFaktor * Me.btnBenutzer.Top)

        Me.btnMeldung.Size = New Size(dFaktor * Me.btnMeldung.Width, dFaktor * Me.btnMeldung.Height)
        Me.btnMeldung.Location = New Point(dFaktor * Me.btnMeldung.Left, dFaktor * Me.btnMeldung.Top)

        Me.btnMeldung2.Size = New Size(dFaktor * Me.btnMeldung2.Width, dFaktor * Me.btnMeldung2.Height)
        Me.btnMeldung2.Location = New Point(dFaktor * Me.btnMeldung2.Left, dFaktor * Me.btnMeldung2.Top)

        Me.lblUserName.Location = New Point(dFaktor * Me.lblUserName.Left, dFaktor * Me.lblUserName.Top)
        Me.lblUserName.Size = New Size(dFaktor * Me.lblUserName.Width, dFaktor * Me.lblUserName.Height)
        ' The scaled font size is clamped to 12 points. For example, a 9-point font at factor 2
        ' would give 18 and is set to 12, while at factor 1.2 it becomes 10.8.
        If Me.lblUserName.Font.Size * dFaktor > 12 Then
            Me.lblUserName.Font = New Font(Me.lblUserName.Font.Name, 12.0, Me.lblUserName.Font.Style)
        Else
            Me.lblUserName.Font = New Font(Me.lblUserName.Font.Name, CType(Me.lblUserName.Font.Size * dFaktor, Single), Me.lblUserName.Font.Style)
        End If
        Me.lblDatumUhrzeit.Location = New Point(dFaktor * Me.lblDatumUhrzeit.Left, dFaktor * Me.lblDatumUhrzeit.Top)
        Me.lblDatumUhrzeit.Size = New Size(dFaktor * Me.lblDatumUhrzeit.Width, dFaktor * Me.lblDatumUhrzeit.Height)
        If Me.lblDatumUhrzeit.Font.Size * dFaktor > 12 Then
            Me.lblDatumUhrzeit.Font = New Font(Me.lblDatumUhrzeit.Font.Name, 12.0, Me.lblDatumUhrzeit.Font.Style)
        Else
            Me.lblDatumUhrzeit.Font = New Font(Me.lblDatumUhrzeit.Font.Name, CType(Me.lblDatumUhrzeit.Font.Size * dFaktor, Single), Me.lblDatumUhrzeit.Font.Style)
        End If

        ' If any resource load throws, the remaining assignments are skipped and the empty Catch
        ' lets construction continue, so controls may keep their designer images.
        Try
            ' bei hoher Auflösung für 27" Touchscreen die großen Bilder einsetzen
            If dFaktor >= 2 Then
                Me.bmpDG = ModGlobal.GetImageFromResource("SYSTEM_danger_4_0.PNG")
                Me.bmpDR = ModGlobal.GetImageFromResource("SYSTEM_danger_1_0.PNG")
                Me.bmpBenutzer = ModGlobal.GetImageFromResource("SYSTEM_key_3.PNG")
                Me.bmpInfo = ModGlobal.GetImageFromResource("SYSTEM_info_32.PNG")

                Me.bmpVD = ModGlobal.GetImageFromResource("stecker_offen_32.bmp")
                Me.bmpVG = ModGlobal.GetImageFromResource("stecker_zu_32.bmp")

            Else

                Me.bmpDG = ModGlobal.GetImageFromResource("SYSTEM_danger_4_0_20_20.PNG")
                Me.bmpDR = ModGlobal.GetImageFromResource("SYSTEM_danger_1_0_20_20.PNG")
                Me.bmpBenutzer = ModGlobal.GetImageFromResource("SYSTEM_key_3_20_20.PNG")
                Me.bmpInfo = ModGlobal.GetImageFromResource("SYSTEM_info_20.PNG")

                Me.bmpVD = ModGlobal.GetImageFromResource("stecker_offen_20.bmp")
                Me.bmpVG = ModGlobal.GetImageFromResource("stecker_zu_20.bmp")
            End If
            ' picFehler and picFehler2 hold the two connector images and are toggled as a pair;
            ' picFehler2 starts hidden.
            Me.picFehler.Image = Me.bmpVG
            Me.picFehler2.Image = Me.bmpVD
            Me.btnBenutzer.Image = Me.bmpBenutzer
            Me.picFehler2.Visible = False
            Me.picInfo.Image = Me.bmpInfo
            Me.Grau = Me.m_grau

        Catch ex As System.Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Raised from btnBenutzer_Click while the bar is hidden; the bar is shown again after the
    ''' handlers return.
    ''' </summary>
    Public Event OnPasswortVerwaltungClick()
    ''' <summary>
    ''' Maps directly onto btnBenutzer's visibility and has no field of its own.
    ''' </summary>
    Public Property MyBenutzerverwaltung() As Boolean
        Get
            Return Me.btnBenutzer.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.btnBenutzer.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also re-syncs the two connector icons from FehlerStehtAn. True shows the form
    ''' only when Projekt.OhneStatusleiste is 0, while False always hides it.
    ''' </summary>
    Public Property MeldungStehtAn() As Boolean
        Get
            Return Me.m_MeldungStehtAn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_MeldungStehtAn = Value
            Try
                If Me.FehlerStehtAn Then
                    Me.picFehler.Visible = False
                    Me.picFehler2.Visible = True
                Else
                    Me.picFehler.Visible = True
                    Me.picFehler2.Visible = False
                End If

                If Me.m_MeldungStehtAn = True Then
                    If Projekt.OhneStatusleiste = 0 Then  ' nur anzeigen, wenn nicht ausdrücklich im VedorManager nicht gewünscht
                        Me.Show()
                    End If
                Else
                    Me.Hide()
                End If

            Catch ex As System.Exception
            Finally
            End Try

        End Set

    End Property
    ''' <summary>
    ''' A True value is counted per second and clears itself after a few distinct seconds. A False
    ''' value resets the icons and hides the bar.
    ''' </summary>
    Public Property FehlerStehtAn() As Boolean
        '0 - Fehler ist nicht anstehend
        '1- Fehler steht an
        Get
            Return m_FehlerStehtAn
        End Get
        Set(ByVal Value As Boolean)
            ' Static locals keep their values between calls on this form, so the count survives
            ' across separate assignments.
            Static iCountFehlerblink As Integer
            Static iSecFehlerblink As Integer

            Me.m_FehlerStehtAn = Value
            ' A fault report is dropped unless DRANETRA_Error is set. The flag is forced back to False
            ' and no icon changes.
            If Not DRANETRA_Error And Value Then
                Me.m_FehlerStehtAn = False
                Exit Property
            End If
            Try
                If Me.m_FehlerStehtAn Then
                    ' Only calls that land in a new second count. Example: True is set at seconds
                    ' 10, 10, 11, 12 and 13, so the count goes 1, 1, 2, 3, 4. At 13 it exceeds 3,
                    ' resets to 0, clears the flag and switches to picFehler2. The comparison uses
                    ' only the second value, so a first call at second 0 does not count.
                    If iSecFehlerblink <> Second(Now()) Then
                        iSecFehlerblink = Second(Now())
                        iCountFehlerblink = iCountFehlerblink + 1
                        If iCountFehlerblink > 3 Then
                            iCountFehlerblink = 0
                            ' Once the flag is cleared, the getter returns False, so Timer1_Tick's
                            ' error branch stops until the property is set True again.
                            Me.m_FehlerStehtAn = False
                            Me.picFehler.Visible = False
                            Me.picFehler2.Visible = True
                            If Projekt.OhneStatusleiste = 0 Then
                                StatusleisteTopMost()
                            End If
                        End If
                    End If
                Else
                    ' A False value always hides the form, even while a message is pending.
                    Me.picFehler.Visible = True
                    Me.picFehler2.Visible = False
                    Me.Hide()
                End If

            Catch ex As System.Exception
            Finally
            End Try
        End Set
    End Property

    ''' <summary>
    ''' True means btnMeldung is hidden at this moment by the blink timer.
    ''' </summary>
    Public ReadOnly Property BlinkStatus() As Boolean
        Get
            Return Me.m_blinkStatus
        End Get

    End Property

    ''' <summary>
    ''' Chooses the grey image (bmpDG) when True and the red one (bmpDR) when False.
    ''' btnMeldung_Click only opens the log-file viewer while this is True.
    ''' </summary>
    Public Property Grau() As Boolean
        'Grau  = wenn kein Fehler anliegt
        '       = Ein Fehler Wurde angeklickt und liegt noch irgendwo an... und ist noch nicht behoben
        Get
            Return m_grau
        End Get
        Set(ByVal Value As Boolean)
            Me.m_grau = Value
            If Me.m_grau Then
                Me.btnMeldung.Image = Me.bmpDG
            Else
                Me.btnMeldung.Image = Me.bmpDR
            End If
        End Set
    End Property

    Public Property Blinken() As Boolean
        'Blinken- Meldebutton blinkt, wenn Meldung aktiv ist
        '
        Get
            Return Me.m_blinken
        End Get
        Set(ByVal Value As Boolean)

            Me.btnMeldung.Visible = True   ' Knopf deß Meldebutton hat immer sichtbar zu sein. Das Blinken realisieren wir durch Ändern der Bildposition.
            If Value Then
                ' Each 500 ms tick toggles the button, so one full blink takes one second.
                m_timer.Enabled = True
                EsStandmalEinFehlerAn = True
            Else
                m_timer.Enabled = False
                Me.m_blinkStatus = False

            End If


            Me.m_blinken = Value
            ' Turning blinking on forces the red image. Turning it off leaves Grau as it was, so
            ' the caller must set the grey image back itself.
            If Me.m_blinken Then
                Me.Grau = False
            End If

        End Set

    End Property

    ''' <summary>
    ''' Drops the bitmap references and stops and disposes of the blink timer; any exception is
    ''' ignored.
    ''' </summary>
    Private Sub frmStatusleiste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            Me.bmpVD = Nothing
            Me.bmpVG = Nothing
            Me.bmpDR = Nothing
            Me.bmpDG = Nothing
            Me.bmpInfo = Nothing
            Me.bmpBenutzer = Nothing
            m_timer.Enabled = False
            m_timer.Dispose()
            
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when messages are enabled (Projekt.Melde = 1) and MeldeSystem exists. The bar
    ''' hides when the list fetched with argument 0 comes back as Nothing or empty, and stays
    ''' visible otherwise.
    ''' </summary>
    Private Sub frmStatusleiste_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Try
            If Projekt.Melde = 1 Then
                If Not MeldeSystem Is Nothing Then
                    Dim MeldeListe As DataView = Nothing
                    MeldeSystem.HoleMeldungsliste(MeldeListe, 0)
                    If IsNothing(MeldeListe) Then
                        Me.Hide()        'Kein Meldeprotokoll vorhanden->LansaZo ausschalten
                    Else
                        If MeldeListe.Count = 0 Then
                            Me.Hide()        'Nichts in Liste, dann LansaZo ausschalten
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
        Finally
        End Try
    End Sub


    '  Blinken wird hier nur gesetzt. Blinken selbst, wird von Runtime übernommen.
    '
    Private Sub BlinkenEinAus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Blinken der Meldetaste
        If btnMeldung.Visible = True Then
            ' Blinking swaps visibility rather than the image, and m_blinkStatus tracks the hidden
            ' phase.
            btnMeldung.Visible = False
            m_blinkStatus = True
        Else
            btnMeldung.Visible = True
            m_blinkStatus = False
        End If
    End Sub

    ' Zeigt Infobox mit Versions-Info
    '
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picInfo.Click
        ' The bar stays hidden while the modal version dialog is open, and is shown again after
        ' the dialog is disposed.
        Me.Hide()
        Dim frmVerInfo As New frmVerInfo
        frmVerInfo.ShowDialog()
        frmVerInfo.Dispose()
        Me.Show()
    End Sub

    'Zeigt Meldungsliste an
    '
    Private Sub btnMeldung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMeldung.Click
        ' With messages disabled (Projekt.Melde = 0) the click does nothing at all.
        If Projekt.Melde = 0 Then Exit Sub
        'nur wenn keine aktive Meldung anliegt, und Projekteigenschaft dazu zugelassen ist
        If Me.Grau AndAlso MeldeSystem.AnzahlTempMeldungen = 0 Then
            ' The log-file viewer is used only when bit 4 of MeldeProtoDatei is clear, a folder is
            ' set and the value is nonzero. Example: 1 gives 1 And 4 = 0, so the viewer path is
            ' taken; 5 has the bit set and falls through to the message list.
            If (Projekt.MeldeProtoDatei And 4) = 0 Then


                If Projekt.Meldeordner.Trim() <> "" Then 'Meldeordner festgelegt->also Meldeprot. in Datei
                    If Not Projekt.MeldeProtoDatei = 0 Then
                        Try

                            Dim s() As String = System.IO.Directory.GetFiles(Projekt.Meldeordner) 'Alle Dateien des Meldeverzeichnisses

                            ' The viewer opens only if the folder contains at least one file.
                            If s.Length > 0 Then
                                Dim frmView As New FrmTxtReport
                                frmView.Ordner = Projekt.Meldeordner
                                frmView.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.Meldeprotokoll
                                frmView.Go()
                                frmView.Show()
                                Exit Sub
                            End If

                        Catch ex As System.Exception
                        End Try
                        ' An empty folder or a GetFiles error also ends here, so nothing is shown
                        ' and the message list is not opened.
                        Exit Sub
                    End If

                End If
            End If
        End If
        ' glbMeldeListeFensterOffen keeps a single message-list window: the first click creates
        ' it, and later clicks reuse glbfrmMeldungsliste.
        If glbMeldeListeFensterOffen = False Then
            glbMeldeListeFensterOffen = True
            Dim frmML As New frmMeldungsliste
            Me.Hide()
            ' Stored globally so that a later click can bring this same instance to the front.
            glbfrmMeldungsliste = frmML
            frmML.Show()
        Else
            Try
                If Not glbfrmMeldungsliste Is Nothing Then
                    glbfrmMeldungsliste.BringToFront()
                    glbfrmMeldungsliste.Show()
                    Me.Hide()
                End If
            Catch ex As System.Exception
            End Try
        End If


    End Sub

    Private Sub btnMeldung2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMeldung2.Click
        ' Passes Nothing for both arguments; btnMeldung_Click does not read them.
        btnMeldung_Click(Nothing, Nothing)
    End Sub

    'Zeigt Onlinestatus-Formular an
    Private Sub picFehler_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFehler.Click
        'Showt Onlinestatus-Formular auf rechter oberer Ecke des Desktops
        'Projekteigenschaft muß dazu geladen sein

        If glbOnlineStatusFensterDa Then Exit Sub ' ein weiterer Klick auf den Device-Button? Dann Formular nicht offnen
        ' Setting the flag before opening makes further clicks on either connector icon exit
        ' early.
        glbOnlineStatusFensterDa = True
        ' This lock stops Timer1_Tick from pulling the bar forward, both for errors and for
        ' StatusleisteOnTop.
        FehlerStehtAnVeriegelung = True

        Dim frmOS As New frmOnlineStatus

        ' Setting False goes through the setter, which resets the icons and hides the bar.
        Me.FehlerStehtAn = False
        Dim i As Integer
        ' Clears the error flag on every Kanal_Info entry.
        For i = 0 To Kanal_Info.Length - 1
            Kanal_Info(i).FehlerStehtAn = False
        Next i
        Me.Invalidate()
        frmOS.Show()
        frmOS.BringToFront()

        ' The position is set after Show, at the global desktop coordinates offset 2 pixels down.
        frmOS.Location = New Point(glb_DesktopX, glb_DesktopY + 2)
        ' The bar flag and the channel flags are cleared again after the status form is shown.
        Me.FehlerStehtAn = False
        Dim j As Integer
        For j = 0 To Kanal_Info.Length - 1
            Kanal_Info(j).FehlerStehtAn = False
        Next
        Me.Invalidate()
    End Sub

    'Zeigt Benutzerverwaltung an
    Private Sub btnBenutzer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBenutzer.Click
        ' The event is raised synchronously, so every handler runs while the bar is hidden.
        Me.Hide()                                   'Jetzt keine Statusleiste anzeigen
        RaiseEvent OnPasswortVerwaltungClick()
        Me.Show()                                   'Jetzt kann Statusleist erneut angezeigt werden
    End Sub

    'Aktualisiert die Statusleisten-Informationen
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The visible branch refreshes the display; the hidden branch only decides whether to
            ' bring the bar back.
            If Me.Visible Then                  'Statusleiste das aktive Fenster
                Dim tim As Date
                tim = TimeOfDay
                lblDatumUhrzeit.Text = Date.Today.ToShortDateString() & " " & tim.ToShortTimeString()
                ' The label is written only when the name has changed, which avoids a repaint on
                ' every tick.
                If (Me.lblUserName.Text <> BenutzerVerwaltung.Akt_Benutzer.Benutzername) Then
                    Me.lblUserName.Text = BenutzerVerwaltung.Akt_Benutzer.Benutzername
                End If


                'Holen das Tastatur- bzw Maus-Status
                If (GetForegroundWindow.ToInt32 = GetHwnd(Me).ToInt32) Then
                    fr.KeyStateTimer.Enabled = True
                End If

                If StatusleisteOnTop And Not FehlerStehtAnVeriegelung Then
                    If Projekt.OhneStatusleiste = 0 Then
                        StatusleisteTopMost()
                    End If
                End If

            Else

                ' Without messages (Projekt.Melde not 1), a hidden bar is never brought back here.
                If Projekt.Melde = 1 Then    'Ohne Melden ist immer die StatusLeiste aktiv und nur über die 
                    'VekorLeiste ein und ausblenden
                    Static EsKamKeineMeldung As Integer = 0 'Soll der letzte Stand der tempVOrgange gesichert werden
                    If Me.MeldungStehtAn Then
                        If Not MeldeSystem Is Nothing Then
                            If MeldeSystem.AnzahlMeldungen() = 0 Then
                                EsKamKeineMeldung = 0
                            Else
                                EsKamKeineMeldung = EsKamKeineMeldung + 1
                                If EsKamKeineMeldung > 5 Then
                                    If Projekt.OhneStatusleiste = 0 Then
                                        StatusleisteTopMost()
                                    End If
                                    EsKamKeineMeldung = 0
                                End If
                            End If
                        Else
                            EsKamKeineMeldung = 0
                        End If

                    End If
                End If
            End If

            ' This check runs whether or not the bar is visible, but only the small bar
            ' (Projekt.KleineStatusleiste = 1) is pulled forward for errors.
            If Me.FehlerStehtAn Then     'Zeige Fehler-Button
                If Not FehlerStehtAnVeriegelung Then
                    If Projekt.KleineStatusleiste = 1 Then
                        If Projekt.OhneStatusleiste = 0 Then
                            StatusleisteTopMost()
                        End If
                    End If
                End If
            End If


            'Wo ist die Leiste sichtbar
            If KleineStatusLeiste_Xpos > Screen.PrimaryScreen.Bounds.Width Then
                StatusleisteOnTop = False
                Me.Hide()
            End If
            If KleineStatusLeiste_Ypos > Screen.PrimaryScreen.Bounds.Height Then
                StatusleisteOnTop = False
                If Not IsNothing(Me) Then
                    Me.Hide()
                End If
            End If

        Catch ex As System.Exception
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' Draws a one-pixel raised border, light on the top and left edges and dark on the bottom and
    ''' right, and disposes of both pens.
    ''' </summary>
    Private Sub frmStatusleiste_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim thinBorderPen1 As New Pen(SystemColors.ControlLight)
            Dim thinBorderPen2 As New Pen(SystemColors.ControlDark)
            e.Graphics.DrawLine(thinBorderPen1, 0, 0, Me.Width - 1, 0)
            e.Graphics.DrawLine(thinBorderPen1, 0, 0, 0, Me.Height - 1)
            e.Graphics.DrawLine(thinBorderPen2, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
            e.Graphics.DrawLine(thinBorderPen2, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            thinBorderPen1.Dispose()
            thinBorderPen2.Dispose()
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub frmStatusleiste_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Static dummy1 As Boolean
        'Verhindert, daß Info-Frame zur Hauptform wird
        Try

            ' In picture-in-picture mode (fr.BildImBild), positions are taken from fr.ParentForm
            ' instead of fr.
            Dim frmRT As frmRuntime = Nothing
            If fr.BildImBild Then
                frmRT = fr.ParentForm  ' ... der Fall, wenn die Statusleiste eingeblendet wird, nachdem wir im Bild-Im-Bild-Modus sind.
            Else
                frmRT = fr
            End If

            ' Height and position are reapplied on every activation. A coordinate of 0 means
            ' follow the runtime form; any other value is used as a fixed position.
            Me.Height = m_iHeight
            If KleineStatusLeiste_Xpos = 0 Then
                Me.Left = frmRT.Left
            Else
                Me.Left = KleineStatusLeiste_Xpos
            End If
            If KleineStatusLeiste_Ypos = 0 Then
                Me.Top = frmRT.Top
            Else
                Me.Top = KleineStatusLeiste_Ypos
            End If


            If fr.KeyStateTimer Is Nothing Then
                Exit Sub
            End If
            'Timerevent "Form1_KeyStates" abstellen
            fr.KeyStateTimer.Enabled = False

        Catch ex As System.Exception
            If Not dummy1 Then
                dummy1 = True
            End If

        Finally


        End Try
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' MyBase.OnLoad raises Load, so frmStatusleiste_Load runs before the positioning below.
        MyBase.OnLoad(e)
        'Verhindert, daß Info-Frame zur Hauptform wird
        Try

            Dim frmRT As frmRuntime = Nothing
            If fr.BildImBild Then
                frmRT = fr.ParentForm  ' ... der Fall, wenn die Statusleiste eingeblendet wird, nachdem wir im Bild-Im-Bild-Modus sind.
            Else
                frmRT = fr
            End If


            Me.Height = m_iHeight
            Me.Left = frmRT.Left
            Me.Top = frmRT.Top
            ' Keeps the full-screen width from the constructor from extending past the runtime
            ' form.
            If Me.Width > frmRT.Width Then Me.Width = frmRT.Width
            ' Timer für die MeldungsButtons starten
            m_timer.Interval = 500
            If KleineStatusLeiste_Xpos = 0 Then
                Me.Left = frmRT.Left
            Else
                Me.Left = KleineStatusLeiste_Xpos
            End If
            If KleineStatusLeiste_Ypos = 0 Then
                Me.Top = frmRT.Top
            Else
                Me.Top = KleineStatusLeiste_Ypos
            End If
            ' This is where blinking becomes possible: the handler is attached here, after the
            ' interval has been set.
            AddHandler m_timer.Tick, AddressOf BlinkenEinAus

            ' Makes the window topmost at its current Left and Top through the HWND_TOPMOST
            ' argument.
            SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

        Catch ex As Exception
            Dim s As String = ""
            s = ex.ToString()
            s &= " "
        Finally

        End Try

    End Sub


    'Habe versucht, die Klicks abzufangen ohne Erfolg. Die Klicks müssen von Buttons kommen.

    Private Sub frmStatusleiste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' The static is initialised on the first click only, so ypos keeps the top position the
        ' bar had at that click.
        Static ypos As Integer = Me.Top
        Try
            ' Only a bar without a configured position toggles; each click moves it 40 pixels down
            ' or back to ypos.
            If Not (KleineStatusLeiste_Xpos = 0) Or Not (KleineStatusLeiste_Ypos = 0) Then
                Exit Sub
            End If
            If Me.Top = ypos Then
                Me.Top = ypos + 40
            Else
                Me.Top = ypos
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub frmStatusleiste_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Try
            If fr.KeyStateTimer Is Nothing Then
                Exit Sub
            End If
            ' Stops the keyboard and mouse state timer when the bar loses activation; Timer1_Tick
            ' enables it again when the bar is in the foreground.
            fr.KeyStateTimer.Enabled = False
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub picFehler2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFehler2.Click
        'Different just on PictureBox image.
        picFehler_Click1(sender, e)
    End Sub

	Private Sub frmStatusleiste_Load( sender As System.Object,  e As System.EventArgs) Handles MyBase.Load
		' When MouseUnsichtbar is set, the mouse cursor is hidden through ShowCursor(0) as the
		' form loads.
		If MouseUnsichtbar Then
			ShowCursor(0)
		End If
	End Sub
	
    ''' <summary>
    ''' This is the common point where the error, message and top-most paths show the bar. Callers
    ''' check Projekt.OhneStatusleiste, and this method checks SuppressTopMost.
    ''' </summary>
    Private Sub StatusleisteTopMost()
        If m_SuppressTopMost = False Then
            Me.Show()
            Me.BringToFront()
        End If
    End Sub
End Class
