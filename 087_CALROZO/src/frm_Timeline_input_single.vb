' A modal dialog that lists switch points, each a time of day paired with one of eight switch
' states, and lets the user edit both. OnPaint draws the visible rows plus an OK/ESC row into an
' off-screen bitmap, rebuilding it only when m_Changed is set, and copies it to the window.
' MouseUp maps a click back to a row using the same row pitch and scroll value, then opens
' frmNumerisch for the time column or frmSchAusText, filled with CPbAuswahl buttons, for the state
' column. The caller must fill Times, Values, field texts, colours and both switch point counts
' before showing the form. Load scales the layout by glbTimelineFaktor, and a 100 ms timer closes
' the dialog with Cancel once glbEingabeDialogeSchliessen becomes True.
Partial Class frm_Timeline_input_single

    ''' <summary>
    ''' Off-screen image of the whole client area; OnPaint disposes the old one before creating its
    ''' replacement, so this form owns the bitmap.
    ''' </summary>
    Private _bmpOff As Bitmap
    ''' <summary>
    ''' Also stores the position in m_Rectangle so Load can tell a position set by the caller from
    ''' none; a call with (0, 0) counts as unset and Load then centres the form.
    ''' </summary>
    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Location = New System.Drawing.Point(x, y)
        m_Rectangle.X = x : m_Rectangle.Y = y
    End Sub

    ''' <summary>
    ''' Index of the last switch point shown and the scroll bar maximum; drawing includes this
    ''' index, so 10 means indexes from the scroll value up to 10.
    ''' </summary>
    Private p_Anzahl_Schaltpunkte As Integer = 10
    ''' <summary>
    ''' Rows visible at once; the bitmap height, the scroll bar height and the position of the
    ''' OK/ESC row all derive from it.
    ''' </summary>
    Private p_Anzahl_SichtbarerSchaltpunkte As Integer = 6
    ''' <summary>
    ''' Upper cap for Anzahl_Schaltpunkte, applied in OnPaint and when the list grows; with the
    ''' default 0, the first paint cuts the list down to index 0.
    ''' </summary>
    Private p_Anzahl_Schaltpunkte_Backup As Integer = 0
    Public Property Anzahl_Schaltpunkte() As Integer
        Get
            Return p_Anzahl_Schaltpunkte
        End Get
        Set(ByVal Value As Integer)
            p_Anzahl_Schaltpunkte = Value
        End Set
    End Property

    Public Property Anzahl_Schaltpunkte_Backup() As Integer
        Get
            Return p_Anzahl_Schaltpunkte_Backup
        End Get
        Set(ByVal Value As Integer)
            p_Anzahl_Schaltpunkte_Backup = Value
        End Set
    End Property

    'Variablen für die Buttongestalltung
    Private Abstand_FelderY As Integer = 22
    ''' <summary>
    ''' Unscaled sizes in pixels; Load multiplies them by the clamped factor, e.g. 20 at factor 1.5
    ''' gives a height of 30 and a row pitch (Abstand_FelderY) of 32.
    ''' </summary>
    Private TasteHeight As Integer = 20
    Private ZeitfeldBreite As Integer = 30
    Private SchalterfeldBreite As Integer = 70
    ''' <summary>
    ''' Set by scrolling and edits to force OnPaint to rebuild _bmpOff instead of reusing it.
    ''' </summary>
    Private m_Changed As Boolean

    ''' <summary>
    ''' Clamped scale factor stored by Load and used by OnPaint for font sizes.
    ''' </summary>
    Dim myFactor As Single = 1.0!
    ''' <summary>
    ''' Switch times in minutes since midnight, shown as hh:mm, e.g. 605 becomes 10:05; 24 slots,
    ''' indexes 0 to 23.
    ''' </summary>
    Private m_Times_Times(23) As Integer
    ''' <summary>
    ''' Switch state per slot; it indexes the eight-element colour and text arrays, so it must stay
    ''' within 0 to 7.
    ''' </summary>
    Private m_Times_Values(23) As Integer

    Private m_Effect As Integer
    ''' <summary>
    ''' Per-state colours and field text ids, one entry for each of the eight switch states.
    ''' </summary>
    Private m_Colors_Front(7) As System.Drawing.Color
    Private m_Colors_Back(7) As System.Drawing.Color
    Private m_FeldTexte(7) As Integer

    ''' <summary>
    ''' Hit areas of the OK and ESC buttons; OnPaint computes them and MouseUp tests clicks against
    ''' them, so they are empty until the first paint.
    ''' </summary>
    Private rect_OK As System.Drawing.Rectangle
    Private rect_ESC As System.Drawing.Rectangle
    ''' <summary>
    ''' Only X and Y are used, as the position given through SetLocation.
    ''' </summary>
    Private m_Rectangle As System.Drawing.Rectangle

    'Min und Max Schaltmöglichkeiten, der Buttons:
    Dim p_SchaltMöglichkeiten_Min As Integer
    Public Property SchaltMöglichkeiten_Min() As Integer
        Get
            Return p_SchaltMöglichkeiten_Min
        End Get
        Set(ByVal Value As Integer)
            p_SchaltMöglichkeiten_Min = Value
        End Set
    End Property

    Dim p_SchaltMöglichkeiten_Max As Integer
    ''' <summary>
    ''' Highest state index offered in the picker opened from the state column; MouseUp caps it at
    ''' 7.
    ''' </summary>
    Public Property SchaltMöglichkeiten_max() As Integer
        Get
            Return p_SchaltMöglichkeiten_Max
        End Get
        Set(ByVal Value As Integer)
            p_SchaltMöglichkeiten_Max = Value
        End Set
    End Property

    Private p_offset As Decimal
    Public Property offset() As Decimal
        Get
            Return p_offset
        End Get
        Set(ByVal Value As Decimal)
            p_offset = Value
        End Set
    End Property

    Private p_Faktor As Decimal
    Public Property Faktor() As Decimal
        Get
            Return p_Faktor
        End Get
        Set(ByVal Value As Decimal)
            p_Faktor = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so frm(i) reads or writes field text id i; ids are resolved through
    ''' GetFieldtext in the current language plus one.
    ''' </summary>
    Default Public Property FeldTexte(ByVal index As Integer) As Integer
        Get
            Return m_FeldTexte(index)
        End Get
        Set(ByVal Value As Integer)
            m_FeldTexte(index) = Value
        End Set
    End Property

    ' Texte der acht Schaltzustände aus dem Zeitfeld (CTimeLine.Feldtexte)
    Private m_SchalterText(7) As String
    Public Property SchalterText(ByVal index As Integer) As String
        Get
            Return m_SchalterText(index)
        End Get
        Set(ByVal Value As String)
            m_SchalterText(index) = Value
        End Set
    End Property

    Public Property SchalterVordergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            Return m_Colors_Front(index)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Colors_Front(index) = Value
        End Set
    End Property
    Public Property SchalterHintergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            Return m_Colors_Back(index)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Colors_Back(index) = Value
        End Set
    End Property
    Public Property Effect() As Integer
        Get
            Return m_Effect
        End Get
        Set(ByVal Value As Integer)
            m_Effect = Value
        End Set
    End Property
    ''' <summary>
    ''' Switch time in minutes for slot index, 0 to 23.
    ''' </summary>
    Public Property Times(ByVal index As Integer) As Integer
        Get
            Return m_Times_Times(index)
        End Get
        Set(ByVal Value As Integer)
            m_Times_Times(index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Switch state for slot index; the picker writes f2.Wert here.
    ''' </summary>
    Public Property Values(ByVal index As Integer) As Integer
        Get
            Return m_Times_Values(index)
        End Get
        Set(ByVal Value As Integer)
            m_Times_Values(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Stops the polling timer so it cannot tick into a form that is already closing.
    ''' </summary>
    Private Sub frm_Timeline_input_single_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        VonAussenSchliessenUeberwachung.Enabled = False

    End Sub

    ''' <summary>
    ''' With KeyPreview set in Load, these keys reach the form even when the scroll bar has focus;
    ''' Escape ends with Cancel and Enter with OK.
    ''' </summary>
    Private Sub frm_Timeline_input_single_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                DialogResult = DialogResult.Cancel
                Me.Close()
            Case Keys.Enter
                e.Handled = True
                DialogResult = DialogResult.OK
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Each typed character is passed on to Numerisch_Press as a one-character string.
    ''' </summary>
    Private Sub frm_Timeline_input_single_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim ch As Char
        ch = e.KeyChar

        Numerisch_Press(e.KeyChar.ToString)
    End Sub

    ''' <summary>
    ''' Closes the dialog when w reads OK or ESC in any letter case; any other string leaves the
    ''' dialog open.
    ''' </summary>
    Public Sub Numerisch_Press(ByVal w As String)
        Try
            Select Case w.ToUpper
                Case "OK"
                    DialogResult = DialogResult.OK
                    Me.Close()
                Case "ESC"
                    DialogResult = DialogResult.Cancel
                    Me.Close()
            End Select
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs once before the form is first shown; it scales the layout, widens the state column to
    ''' fit its texts and positions the form.
    ''' </summary>
    Private Sub frm_Timeline_input_single_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Untermasken duerfen nicht selbst geschlossen werden, nur von der Hauptmaske aus
        glbEingabeDialogeSchliessen = False

        'minimum und Maximum Wert des VerteilerFelds
        Me.VScrollBar1.Maximum = p_Anzahl_Schaltpunkte
        ' A page step of six matches the six visible rows.
        Me.VScrollBar1.LargeChange = 6

        ' The factor is clamped to 1.2 to 4.0, e.g. a global 1.0 becomes 1.2, which turns the row
        ' height of 20 into 24 and the pitch into 26.
        Dim myFactor As Single = glbTimelineFaktor
        If myFactor < 1.2 Then myFactor = 1.2
        If myFactor > 4.0 Then myFactor = 4.0
        Me.myFactor = myFactor
        TasteHeight = CInt(TasteHeight * myFactor)
        Abstand_FelderY = TasteHeight + 2
        Me.ZeitfeldBreite = CInt(ZeitfeldBreite * myFactor)
        Me.SchalterfeldBreite = CInt(SchalterfeldBreite * myFactor)

        Dim TextToDraw_Width As Single
        Dim TextToDraw As String
        TextToDraw = ""
        ' Picks the text with the most characters among the eight states, which is measured below
        ' to size the state column.
        For n As Integer = 0 To 7
            Dim t As String = GetFieldtext(FeldTexte(n), Projekt.AktuelleSprache + 1)
            If t.Length > TextToDraw.Length Then TextToDraw = t
        Next
        'Maximaler Schalter Text ermitteln
        Dim f As New System.Drawing.Font(FontFamily.GenericSansSerif, 12.0! * Me.myFactor, FontStyle.Regular)
        ' A temporary Graphics is needed because measuring happens before any paint; it is
        ' disposed on leaving the Using block.
        Using gMeasure As Graphics = CreateGraphics()
            TextToDraw_Width = gMeasure.MeasureString(TextToDraw, f).Width + 1
        End Using
        f.Dispose()
        f = Nothing
        ' The state column only grows, to the measured width plus 4, and never shrinks below its
        ' scaled default.
        If Me.SchalterfeldBreite < (TextToDraw_Width + 4) Then Me.SchalterfeldBreite = CInt(TextToDraw_Width + 4)

        'Nur wenn der Desktop grösser als die Maske ist kann zentriert werden, sonst nicht
        If glb_DesktopW > Me.Width And glb_DesktopH > Me.Height Then
            'Maskenposition zurücksetzen, prüfen ob eine Position gesetzt wurde
            If Me.m_Rectangle.X = 0 And Me.m_Rectangle.Y = 0 Then
                ' When no position was given, the form is centred in the desktop area described by
                ' the glb_Desktop values.
                Me.Location = New System.Drawing.Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), _
                                        glb_DesktopY + CInt((glb_DesktopH - Me.Height) / 2))
            Else
                Me.Left = m_Rectangle.X
                Me.Top = m_Rectangle.Y
            End If
        Else
            ' When the form does not fit the desktop, it is centred regardless of SetLocation, and
            ' the offset can go negative, e.g. desktop width 800 and form width 900 give X minus
            ' 50.
            Me.Location = New System.Drawing.Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), _
                                       glb_DesktopY + CInt((glb_DesktopH - Me.Height) / 2))
        End If

        ' Lets the form see Enter and Escape in KeyUp before child controls do.
        Me.KeyPreview = True

        'Uheberwachung starten
        Me.VonAussenSchliessenUeberwachung.Interval = 100
        ' Polls every 100 ms for a close request from the main form, because this dialog runs
        ' modally and cannot otherwise be told to close.
        Me.VonAussenSchliessenUeberwachung.Enabled = True

    End Sub

    ''' <summary>
    ''' A scroll only flags a rebuild; the repaint then starts drawing at the new Value.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Dim value As Integer = Me.VScrollBar1.Value
        m_Changed = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds _bmpOff when needed, resizes the form and its scroll bar to fit, then copies the
    ''' bitmap onto the window on every paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        'Bitmap neu zeichnen, Daten holen
        Dim g As System.Drawing.Graphics = Nothing
        Dim f As System.Drawing.Font = Nothing
        Dim fSmall As System.Drawing.Font = Nothing
        Dim b As System.Drawing.Brush = Nothing

        Try
            'Bitmap neu zeichnen
            If (_bmpOff Is Nothing) OrElse (m_Changed = True) Then
                ' Cleared first, so flags set while drawing, such as ValueChanged from the Maximum
                ' change below, trigger one more rebuild.
                m_Changed = False

                If _bmpOff IsNot Nothing Then
                    _bmpOff.Dispose()
                    _bmpOff = Nothing
                End If
                ' The width is the time column, a 2-pixel gap, the state column and 1; the height
                ' holds the visible rows plus two more for the OK/ESC row, e.g. pitch 26 gives 8 ×
                ' 26 = 208.
                _bmpOff = New System.Drawing.Bitmap(Me.ZeitfeldBreite + Me.SchalterfeldBreite + 3, (Me.p_Anzahl_SichtbarerSchaltpunkte + 2) * Abstand_FelderY, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g = System.Drawing.Graphics.FromImage(_bmpOff)

                f = New System.Drawing.Font(FontFamily.GenericSansSerif, 12.0! * Me.myFactor, FontStyle.Regular)
                fSmall = New System.Drawing.Font(FontFamily.GenericSansSerif, 8.0! * Me.myFactor, FontStyle.Regular)

                b = New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlText)

                Dim MaxCount As Integer
                ' First index drawn is the scroll value, so row 0 of the bitmap shows slot Value.
                MaxCount = Me.VScrollBar1.Value
                Dim AnzeigeRow As Integer = 0
                'zum max. Wert zählen
                If Me.p_Anzahl_Schaltpunkte > Me.p_Anzahl_Schaltpunkte_Backup Then
                    ' The count is capped at the backup value; Value is read again because
                    ' lowering Maximum below Value makes the scroll bar lower Value.
                    Me.p_Anzahl_Schaltpunkte = Me.p_Anzahl_Schaltpunkte_Backup
                    Me.VScrollBar1.Maximum = Me.p_Anzahl_Schaltpunkte
                    MaxCount = Me.VScrollBar1.Value
                End If
                ' Inclusive loop that stops after the visible rows, e.g. Value 3 and count 10 draw
                ' slots 3 to 8 in rows 0 to 5.
                For Z As Integer = MaxCount To Me.p_Anzahl_Schaltpunkte
                    Dim Text = ""
                    Dim TextOffset As Integer = 0
                    Dim ranking As Integer
                    Dim y0 As Integer = (AnzeigeRow * Abstand_FelderY)
                    DrawEffect_(g, Me.Effect, 0, y0, Me.ZeitfeldBreite, TasteHeight, Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                    ' Slot 0 gets border style 0 and the others style 1; MouseUp also refuses to
                    ' edit the time of slot 0.
                    If Z = 0 Then
                        Draw3DBorder(g, 0, y0, Me.ZeitfeldBreite, TasteHeight, 0)
                    Else
                        Draw3DBorder(g, 0, y0, Me.ZeitfeldBreite, TasteHeight, 1)
                    End If
                    ' Minutes split into hours and minutes with integer division, e.g. 1439
                    ' becomes 23:59, drawn in the small font.
                    Text = Format(Me.Times(Z) \ 60, "00") + ":" + Format(Me.Times(Z) Mod 60, "00")
                    Dim sz As System.Drawing.SizeF
                    Dim rect As System.Drawing.RectangleF
                    sz = g.MeasureString(Text, f)
                    rect = New System.Drawing.RectangleF(0, y0, Me.ZeitfeldBreite, TasteHeight)
                    ranking = 1
                    DrawStringWordWrapped(g, Text, 0, y0, Me.ZeitfeldBreite, TasteHeight, System.Drawing.SystemColors.ControlText, fSmall, ranking)

                    'Zahlfeld zeichnen

                    sz = New System.Drawing.SizeF
                    ' The slot's state index chooses the background colour, the text and the
                    ' foreground colour of the state cell.
                    Dim t As Integer = Me.Values(Z)
                    Dim back_color As Color = SchalterHintergrundfarbe(t)

                    DrawEffect_(g, Me.Effect, Me.ZeitfeldBreite + 2, y0, Me.SchalterfeldBreite, TasteHeight, back_color, back_color)

                    'Rahmen zeichenen
                    Draw3DBorder(g, Me.ZeitfeldBreite + 2, y0, Me.SchalterfeldBreite, TasteHeight, 1)

                    Text = GetFieldtext(Me.FeldTexte(t), Projekt.AktuelleSprache + 1)
                    rect = New System.Drawing.RectangleF(Me.ZeitfeldBreite + 2, y0, Me.SchalterfeldBreite, TasteHeight)
                    Dim fore_color As Color = SchalterVordergrundfarbe(t)

                    DrawStringWordWrapped(g, Text, Me.ZeitfeldBreite + 2, y0, Me.SchalterfeldBreite, TasteHeight, fore_color, f, ranking)
                    Text = Nothing
                    AnzeigeRow += 1
                    ' Ends the loop once every visible row is filled, even if more slots remain.
                    If AnzeigeRow > (p_Anzahl_SichtbarerSchaltpunkte - 1) Then Exit For
                Next
                ' OK and ESC each take half of the total width, with ESC starting one pixel past
                ' the midpoint.
                Dim GesamtBreite As Integer = Me.ZeitfeldBreite + 2 + Me.SchalterfeldBreite
                rect_OK.X = 0
                ' The button row sits half a pitch below the last visible row, e.g. (6 + 0.5) × 26
                ' = 169.
                rect_OK.Y = CInt((p_Anzahl_SichtbarerSchaltpunkte + 0.5) * Abstand_FelderY)
                rect_OK.Width = CInt(GesamtBreite / 2)
                rect_OK.Height = TasteHeight
                DrawEffect(g, CType(Me.Effect, FieldEffect), rect_OK.X, rect_OK.Y, rect_OK.Width, rect_OK.Height, Effekt_Farbe_OK, Effekt_Farbe_OK)
                DrawStringWordWrapped(g, "OK", rect_OK.X, rect_OK.Y, rect_OK.Width, rect_OK.Height, System.Drawing.SystemColors.ControlText, f, 1)
                Draw3DBorder(g, rect_OK.X, rect_OK.Y, rect_OK.Width, rect_OK.Height, 1)

                rect_ESC.X = CInt(GesamtBreite / 2 + 1)
                rect_ESC.Y = CInt((p_Anzahl_SichtbarerSchaltpunkte + 0.5) * Abstand_FelderY)
                rect_ESC.Width = CInt(GesamtBreite / 2)
                rect_ESC.Height = TasteHeight
                DrawEffect(g, CType(Me.Effect, FieldEffect), rect_ESC.X, rect_ESC.Y, rect_ESC.Width, rect_ESC.Height, Effekt_Farbe_CLR, Effekt_Farbe_CLR)
                DrawStringWordWrapped(g, "ESC", rect_ESC.X, rect_ESC.Y, rect_ESC.Width, rect_ESC.Height, System.Drawing.SystemColors.ControlText, f, 1)
                Draw3DBorder(g, rect_ESC.X, rect_ESC.Y, rect_ESC.Width, rect_ESC.Height, 1)

                ' Set to Nothing after disposing so the Finally block does not dispose it again.
                g.Dispose()
                g = Nothing

                ' The scroll bar sits right of both columns and reaches down to the bottom of the
                ' OK row; the client size is then taken from it, so the form size follows each
                ' rebuild.
                Me.VScrollBar1.Location = New System.Drawing.Point(GesamtBreite + 2, 0)
                Me.VScrollBar1.Height = CInt(((Me.p_Anzahl_SichtbarerSchaltpunkte + 0.5) * Abstand_FelderY) + TasteHeight)
                Me.VScrollBar1.Width = 30
                Dim TotalTasten_K As System.Drawing.Size
                TotalTasten_K.Width = Me.VScrollBar1.Left + Me.VScrollBar1.Width
                TotalTasten_K.Height = Me.VScrollBar1.Height
                Me.ClientSize = TotalTasten_K
                ' After resizing, the form is pushed back inside the primary screen's bottom and
                ' right edges.
                If (Me.Top + Me.Height) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                    Me.Top = Screen.PrimaryScreen.Bounds.Height - Me.Height
                End If
                If (Me.Left + Me.Width) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                    Me.Left = Screen.PrimaryScreen.Bounds.Width - Me.Width
                End If
            End If

            ' Bitmap auf dem Fensterhintergrund zeichnen
            If (_bmpOff Is Nothing) Then
                Exit Sub
            End If
            ' Copied on every paint, including paints that reuse the bitmap without rebuilding it.
            e.Graphics.DrawImage(_bmpOff, 0, 0)

        Catch
        Finally
            ' Releases whatever was created before an exception cut the drawing short.
            If (Not g Is Nothing) Then
                g.Dispose()
                g = Nothing
            End If
            If (Not f Is Nothing) Then
                f.Dispose()
                f = Nothing
            End If
            If (Not fSmall Is Nothing) Then
                fSmall.Dispose()
                fSmall = Nothing
            End If
            If (Not b Is Nothing) Then
                b.Dispose()
                b = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Effect 0 fills plainly; other effects draw a one-pixel-wide strip of height h and stretch it
    ''' to width w, so only vertical variation survives, and each strip is cached in EffectHash.
    ''' </summary>
    Private Sub DrawEffect_(ByRef g As Graphics, ByVal effects As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal w As Integer, ByVal h As Integer, ByVal fcol As Color, ByVal bcol As Color)
        Dim s As String
        If effects = 0 Then
            Using br As New SolidBrush(bcol)
                g.FillRectangle(br, x0, y0, w, h)
            End Using

        Else
            Dim eff As FieldEffect = CType(effects, FieldEffect)
            s = ""
            ' The cache key holds the height, both colours and the effect name but not the width,
            ' so one strip serves cells of any width.
            s = h.ToString & ":" & Hex(bcol.ToArgb) & ":" & Hex(fcol.ToArgb) & ":" & eff.ToString
            If EffectHash.Count > 0 And EffectHash.ContainsKey(s) Then
                DrawStretchedImage(g, CType(EffectHash.Item(s), Bitmap), x0, y0, w, h)
            Else
                Dim _bitmap As New Bitmap(1, h, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                Dim _graphics As Graphics = Graphics.FromImage(_bitmap)
                'Bitmap aufbauen
                DrawEffectNew(_graphics, eff, 0, 0, 1, h, bcol, fcol)
                _graphics.Dispose()
                'Bitmap auf die Zielbitmap kopieren und skalieren
                DrawStretchedImage(g, _bitmap, x0, y0, w, h)
                ' From here the bitmap belongs to EffectHash, which keeps it for later calls.
                EffectHash.Add(s, _bitmap)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left button only; OK ends with OK and ESC ends with Abort, unlike the Escape key, which
    ''' gives Cancel; the hit tests include the right and bottom edges.
    ''' </summary>
    Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim row As Integer
        Dim row1 As Integer
        Dim Text As String
        Try
            'Nur Bedienen wenn Links gedrückt wird
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If ((e.X >= rect_OK.X) AndAlso (e.X <= rect_OK.X + rect_OK.Width)) AndAlso ((e.Y >= rect_OK.Y) AndAlso (e.Y <= rect_OK.Y + rect_OK.Height)) Then
                    DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Exit Sub
                End If
                If ((e.X >= rect_ESC.X) AndAlso (e.X <= rect_ESC.X + rect_ESC.Width)) AndAlso ((e.Y >= rect_ESC.Y) AndAlso (e.Y <= rect_ESC.Y + rect_ESC.Height)) Then
                    DialogResult = Windows.Forms.DialogResult.Abort
                    Me.Close()
                    Exit Sub
                End If


                ' Row pitch is TasteHeight + 2, matching Abstand_FelderY, and the scroll value
                ' turns a row into a slot index, e.g. pitch 26, Value 3 and Y 60 give row 2 and
                ' slot 5.
                row = e.Y \ (TasteHeight + 2)
                row1 = row
                row1 = row1 + Me.VScrollBar1.Value
                'In welches Tastenfeld wurde geklickt
                Dim Zwettel As Integer
                ' Clicks left of ZeitfeldBreite edit the time; the state branch below needs X past
                ' the 2-pixel gap, so one click never reaches both.
                If e.X < Me.ZeitfeldBreite Then

                    'Zeit Eingabefenster aufrufen
                    If row1 > -1 AndAlso row < p_Anzahl_SichtbarerSchaltpunkte AndAlso row1 <= Me.VScrollBar1.Maximum Then
                        ' Slot 0 is shown in row 0 only while scrolled to the top, so its time is
                        ' never edited here.
                        If row = 0 And Me.VScrollBar1.Value = 0 Then
                            ' Do Nothing
                        Else
                            Dim AktuellePosition As Drawing.Rectangle
                            Dim TasteBig As Drawing.Rectangle
                            AktuellePosition.X = Me.Left
                            AktuellePosition.Y = Me.Top
                            AktuellePosition.Width = Me.Width
                            AktuellePosition.Height = Me.Height

                            TasteBig = New Drawing.Rectangle(-1, -1, 0, 0)
                            ' The numeric dialog reads its limits from the shared stfrmNumerisch:
                            ' 0 to 1439 minutes, shown as 00:00 to 23:59, and it starts from the
                            ' current time as hh:mm.
                            Dim mynum As New frmNumerisch(True, False, ZeitfeldTeilung.T60, AktuellePosition, TasteBig)
                            stfrmNumerisch.MinWert = 0.0
                            stfrmNumerisch.sMinWert = "00:00"
                            stfrmNumerisch.MaxWert = 1439.0
                            stfrmNumerisch.sMaxWert = "23:59"
                            stfrmNumerisch.sValue = Format(Me.Times(row1) \ 60, "00") & ":" & Format(Me.Times(row1) Mod 60, "00")
                            mynum.ZeitString = stfrmNumerisch.sValue
                            Text = stfrmNumerisch.sValue
                            Dim x As Integer
                            x = Me.Left + e.X
                            Dim y As Integer
                            y = Me.Top + e.Y
                            ' The dialog size is scaled by the global factor; after
                            ' Adjust_window_to_Screen the position is made relative to the desktop
                            ' origin and clamped to zero.
                            Dim w As Integer = CInt(180.0! * glbTimelineFaktor)
                            Dim h As Integer = CInt(186.0! * glbTimelineFaktor)
                            Adjust_window_to_Screen(x, y, w, h)
                            x = x - glb_DesktopX
                            y = y - glb_DesktopY
                            If x < 0 Then x = 0
                            If y < 0 Then y = 0
                            mynum.SetLocation(x, y)
                            If mynum.ShowDialog = DialogResult.OK Then
                                Me.Times(row1) = mynum.Zeit
                                ' Editing the last counted slot grows the list by one, up to the
                                ' backup cap, and scrolls so the new end is near the bottom, e.g.
                                ' slot 10 with count 10 and backup 23 gives count 11 and Value 6.
                                If row1 >= Me.p_Anzahl_Schaltpunkte Then
                                    row1 = row1 + 1
                                    If row1 > Me.p_Anzahl_Schaltpunkte_Backup Then row1 = Me.p_Anzahl_Schaltpunkte_Backup
                                    Me.p_Anzahl_Schaltpunkte = row1
                                    Me.VScrollBar1.Maximum = row1
                                    Zwettel = row1 - 5
                                    If Zwettel < 0 Then Zwettel = 0
                                    Me.VScrollBar1.Value = Zwettel
                                End If

                            End If
                            mynum.Dispose()
                            mynum = Nothing
                            ' The bitmap is rebuilt even after a cancelled edit.
                            m_Changed = True
                            Me.Invalidate()
                        End If
                    End If
                End If

                'Schaltfläche Auswahl zeigen
                If e.X > Me.ZeitfeldBreite + 2 And e.X < (Me.ZeitfeldBreite + Me.SchalterfeldBreite) + 2 Then
                    ' Same row and range check as the time column, so clicks below the last
                    ' visible row or past Maximum do nothing.
                    If row1 > -1 AndAlso row < p_Anzahl_SichtbarerSchaltpunkte AndAlso row1 <= Me.VScrollBar1.Maximum Then

                        Dim Bx As Integer = 40
                        Dim By As Integer = 110
                        ' The picker scale uses its own global factor, clamped to 1.0 to 4.0.
                        Dim myFaktorA As Single = glbNumerischFaktor

                        If myFaktorA < 1.0 Then myFaktorA = 1.0
                        If myFaktorA > 4.0 Then myFaktorA = 4.0

                        Dim p2 As New System.Drawing.Point(e.X, e.Y)
                        Dim f2 As New frmSchAusText(p2)
                        ' ct starts as a fresh control so the size lines after the loop still have
                        ' one when no button is created.
                        Dim ct As CPbAuswahl = New CPbAuswahl

                        Dim longestText As String
                        longestText = ""
                        Dim i As Integer
                        Dim rangHighest As Integer
                        For i = 0 To 7
                            Dim s2 As String = ""
                            s2 = GetFieldtext(m_FeldTexte(i), Projekt.AktuelleSprache + 1)
                            If s2.Length > longestText.Length Then longestText = s2
                            If s2.Length > 0 Then rangHighest = i
                        Next

                        ' The number of buttons is SchaltMöglichkeiten_max + 1, capped at eight;
                        ' this value replaces the one found in the loop above.
                        rangHighest = Me.SchaltMöglichkeiten_max
                        If rangHighest > 7 Then rangHighest = 7

                        ' Font 12 × factor clamped to 8 to 14 and buttons 100 × 18 × factor capped
                        ' at 300 × 50, e.g. factor 2 gives font 14 and buttons 200 × 36.
                        Dim fontH As Single = 12.0
                        fontH *= myFaktorA

                        If fontH < 8.0 Then fontH = 8.0
                        If fontH > 14.0 Then fontH = 14.0

                        Dim buttonW As Integer = 100
                        Dim buttonH As Single = 18
                        buttonW = CInt(buttonW * myFaktorA)
                        buttonH *= myFaktorA
                        If buttonH > 50 Then buttonH = 50
                        If buttonW > 300 Then buttonW = 300
                        Dim schrift As New Font(FontFamily.GenericSansSerif, fontH, FontStyle.Regular)
                        Dim abstandY As Single = 2
                        ' Buttons are stacked from Y 2 in steps of buttonH + 4; HotKey and
                        ' Wertigkeit both hold the state index, and each click goes to f2.b_Click.
                        For i = 0 To rangHighest
                            ct = New CPbAuswahl
                            Dim s3 As String = ""
                            s3 = GetFieldtext(m_FeldTexte(i), Projekt.AktuelleSprache + 1)
                            ct.Feldtext = s3

                            ct.Location = New Point(20, CInt(abstandY))
                            ct.Schriftart = schrift
                            ct.Size = New Size(buttonW, CInt(buttonH))
                            abstandY = abstandY + buttonH + 4
                            ct.HotKey = i
                            ct.Vordergrund = SchalterVordergrundfarbe(i)
                            ct.Hintergrundfarbe = SchalterHintergrundfarbe(i)
                            ct.Wertigkeit = i
                            ct.Effects = Me.Effect
                            f2.Controls.Add(ct)
                            AddHandler ct.Click, AddressOf f2.b_Click
                        Next
                        ' Label k+1 is centred on button k at (2k+1)(buttonH + 4)/2 − 8 and hidden
                        ' when that button does not exist, e.g. buttonH 18 puts Label1 at 3 and
                        ' Label2 at 25.
                        Select Case rangHighest
                            Case Is < 0
                                f2.Label1.Visible = False
                            Case Else
                                f2.Label1.Location = New Point(1, CInt((1.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 1
                                f2.Label2.Visible = False
                            Case Else
                                f2.Label2.Location = New Point(1, CInt((3.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 2
                                f2.Label3.Visible = False
                            Case Else
                                f2.Label3.Location = New Point(1, CInt((5.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 3
                                f2.Label4.Visible = False
                            Case Else
                                f2.Label4.Location = New Point(1, CInt((7.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 4
                                f2.Label5.Visible = False
                            Case Else
                                f2.Label5.Location = New Point(1, CInt((9.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 5
                                f2.Label6.Visible = False
                            Case Else
                                f2.Label6.Location = New Point(1, CInt((11.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 6
                                f2.Label7.Visible = False
                            Case Else
                                f2.Label7.Location = New Point(1, CInt((13.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        Select Case rangHighest
                            Case Is < 7
                                f2.Label8.Visible = False
                            Case Else
                                f2.Label8.Location = New Point(1, CInt((15.0 * (buttonH + 4)) / 2 - 8))
                        End Select
                        ' Height is the bottom of the last button plus the form's non-client
                        ' height plus 4; width gives equal 20-pixel margins on both sides of the
                        ' buttons.
                        f2.Height = ct.Location.Y + ct.Height + f2.Height - f2.ClientRectangle.Height + 4
                        f2.Width = (ct.Location.X * 2) + ct.Width
                        Dim x As Integer
                        x = Me.Left + e.X
                        Dim y As Integer
                        y = Me.Top + e.Y
                        Dim w As Integer = f2.Width
                        Dim h As Integer = f2.Height
                        Adjust_window_to_Screen(x, y, w, h)
                        f2.Location = New Point(x, y)
                        f2.SetLocation(x, y)
                        ' On OK, the picked state f2.Wert becomes the slot's value and the bitmap
                        ' is rebuilt.
                        Dim sr As DialogResult = f2.ShowDialog()

                        If sr = Windows.Forms.DialogResult.OK Then
                            Me.Values(row1) = f2.Wert
                            m_Changed = True
                            Me.Invalidate()

                        End If
                        f2.Dispose()
                        f2 = Nothing
                        schrift.Dispose()
                        Me.Invalidate()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure while handling a click is reported to the user in a message box instead
            ' of being passed on.
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub New()
        ' Wichtig: Der Formulardesigner benötigt folgenden Aufruf
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Polling timer; Load starts it, and Closing or the first tick that sees the close request
    ''' stops it.
    ''' </summary>
    Private WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Ends the dialog with Cancel when the main form sets glbEingabeDialogeSchliessen; Load
    ''' cleared that flag first.
    ''' </summary>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen = True Then
            Me.VonAussenSchliessenUeberwachung.Enabled = False
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

End Class
