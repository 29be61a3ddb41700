''' <summary>
''' Laden und Tastenfeld der Zahleneingabe: oben der Eingabewert (lblWertA), darunter Minimum
''' (BGContainer2A) und Maximum (BGContainer3A), darunter die 4 x 4 Tasten, die OnPaint zeichnet.
''' Ein Klick trifft die Taste über MouseDown, MouseUp löst sie aus (Numerisch_Press).
''' </summary>
Partial Class frmNumerisch

    Private Sub frmNumerisch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' über allen Fenstern, auch über der Statusleiste (wie 029 Form3_Load)
        Me.TopMost = True
        Me.BringToFront()
        myFactor = glbNumerischFaktor
        TasteWidth = CInt(56 * myFactor)
        TasteHeight = CInt(44 * myFactor)
        TxtHeight = CInt(40 * myFactor)
        MinMaxHeight = CInt(24 * myFactor)
        KeyboardYOffset = TxtHeight + MinMaxHeight
        Me.ClientSize = New Size(4 * TasteWidth, KeyboardYOffset + 4 * TasteHeight)
        m_originalSize = Me.ClientSize

        ' Neben das Eingabefeld: die Aufrufer setzen glb_DesktopX/Y für die Dauer des Dialogs
        ' auf den Ursprung ihres Fensters, m_Rectangle ist das Feld darin. Reicht der Platz
        ' rechts nicht, kommt das Tastenfeld links daneben.
        If m_Rectangle.Width > 0 Then
            Dim arbeitsfläche As Rectangle = Screen.PrimaryScreen.WorkingArea
            Dim x As Integer = glb_DesktopX + m_Rectangle.Right + 2
            If x + Me.Width > arbeitsfläche.Right Then x = glb_DesktopX + m_Rectangle.Left - Me.Width - 2
            Dim y As Integer = glb_DesktopY + m_Rectangle.Top
            If y + Me.Height > arbeitsfläche.Bottom Then y = arbeitsfläche.Bottom - Me.Height
            SetLocation(Math.Max(arbeitsfläche.Left, x), Math.Max(arbeitsfläche.Top, y))
        End If

        ' Vorgabe wie von den Aufrufern gesetzt: Zeit- und Datumsfelder über ZeitString und
        ' DatumString, alle anderen über stfrmNumerisch.sValue.
        Dim vorgabe As String = stfrmNumerisch.sValue
        If m_bZeit Then vorgabe = m_sZeit
        If m_bDatum Then vorgabe = m_sDatum
        If vorgabe Is Nothing OrElse vorgabe = "" Then vorgabe = "0"

        ' Farben wie PrüfeMinMax sie im gültigen Bereich setzt
        lblWertA = New CPbAlphaZeichen("", vorgabe, New Size(4 * TasteWidth, TxtHeight))
        lblWertA.Location = New Point(0, 0)
        lblWertA.Hintergrundfarbe = Color.Black
        lblWertA.Vordergrund = Color.White
        lblWertA.Ausrichtung = 2
        BGContainer2A = New CPbAlphaZeichen("", If(stfrmNumerisch.sMinWert, ""), New Size(2 * TasteWidth, MinMaxHeight))
        BGContainer2A.Location = New Point(0, TxtHeight)
        BGContainer2A.Hintergrundfarbe = Color.Black
        BGContainer2A.Vordergrund = Color.Yellow
        BGContainer2A.Ausrichtung = 1
        BGContainer3A = New CPbAlphaZeichen("", If(stfrmNumerisch.sMaxWert, ""), New Size(2 * TasteWidth, MinMaxHeight))
        BGContainer3A.Location = New Point(2 * TasteWidth, TxtHeight)
        BGContainer3A.Hintergrundfarbe = Color.Black
        BGContainer3A.Vordergrund = Color.Red
        BGContainer3A.Ausrichtung = 2
        For Each z As CPbAlphaZeichen In New CPbAlphaZeichen() {BGContainer2A, BGContainer3A}
            z.Schriftart = New Font(FontFamily.GenericSansSerif, 9 * myFactor, FontStyle.Regular)
        Next
        Me.Controls.Add(lblWertA)
        Me.Controls.Add(BGContainer2A)
        Me.Controls.Add(BGContainer3A)

        Me.KeyPreview = True
        AddHandler Me.KeyPress, AddressOf frmNumerisch_KeyPress
        AddHandler Me.KeyUp, AddressOf frmNumerisch_KeyUp
        AddHandler Me.MouseUp, AddressOf frmNumerisch_MouseUp
        AddHandler Me.Closing, AddressOf frmNumerisch_Closing
        AddHandler Me.Closed, AddressOf Form3_Closed
        AddHandler Me.Activated, AddressOf frmNumerisch_Activated

        ' glbEingabeDialogeSchliessen schließt den Dialog von außen
        VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer
        VonAussenSchliessenUeberwachung.Interval = 250
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    ''' <summary>
    ''' Trifft die Taste unter dem Mauszeiger: Spalte und Zeile im 4 x 4-Feld unter
    ''' KeyboardYOffset, Index = 4 * Zeile + Spalte wie in GetButtonLabelFromIndex.
    ''' </summary>
    Private Sub frmNumerisch_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        _pressedButtonText = String.Empty
        _clickedButtonRect = Rectangle.Empty
        If e.Button <> MouseButtons.Left OrElse TasteWidth <= 0 OrElse TasteHeight <= 0 Then Exit Sub
        If e.Y < KeyboardYOffset Then Exit Sub
        Dim spalte As Integer = e.X \ TasteWidth
        Dim zeile As Integer = (e.Y - KeyboardYOffset) \ TasteHeight
        If spalte < 0 OrElse spalte > 3 OrElse zeile < 0 OrElse zeile > 3 Then Exit Sub
        _pressedButtonText = GetButtonLabelFromIndex(4 * zeile + spalte)
        _clickedButtonRect = New Rectangle(spalte * TasteWidth, KeyboardYOffset + zeile * TasteHeight, TasteWidth, TasteHeight)
        Me.Invalidate(_clickedButtonRect)
    End Sub

End Class
