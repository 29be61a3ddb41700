' Shows a process value as a four-digit string with a dot after the second digit, and paints it
' either in its own window or into a caller's bitmap. Aktualisieren polls the value and its
' optional minimum and maximum through LesePVA, clamps the value, caches the limits and
' invalidates only when something changed. OnPaint and PaintParent then call FormatiereWert to
' build the text. Fonts come from the per-language internal arrays or, when FieldFontEx holds more
' than three entries, from the global font list, with a fixed-family fallback when the font cannot
' be created. A release inside an input field records a pending click, which Aktualisieren raises
' later once no mouse button is held.
Option Strict On
Option Explicit On

Public Class CDatum
    Inherits CSteuerelement

    Private bMouseDown As Boolean           'Flag damit das Icon gedrückt gezeichnet wird
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Per-language style bit masks: bit 1 is bold, 2 italic, 4 strikeout and 8 underline. Readers
    ''' cap the language index at 2, so indices 0 to 2 are used.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    ''' <summary>
    ''' Has four slots (0 to 3); every reader in this class caps the language index at 2.
    ''' </summary>
    Private m_Schriftarten(3) As String
    ''' <summary>
    ''' Per-language point sizes, read at the same capped index as m_Schriftarten.
    ''' </summary>
    Private m_Schriftgrößen(3) As Integer
    ''' <summary>
    ''' Copied into BackColor at paint time, so a new value shows at the next repaint.
    ''' </summary>
    Private m_Hintergrund As Color
    Private m_Vordergrund As Color
    ''' <summary>
    ''' Last minimum read in Aktualisieren, kept only to detect changes between polls.
    ''' </summary>
    Private m_MinWert As Int16
    ''' <summary>
    ''' Last maximum read in Aktualisieren, compared on the next poll.
    ''' </summary>
    Private m_MaxWert As Int16
    ''' <summary>
    ''' Last text built by FormatiereWert and returned by Text; stays empty until the first
    ''' successful format.
    ''' </summary>
    Private m_strDatum As String = String.Empty
    Private m_bmpOff As Bitmap = Nothing    'Zwischenspeicher fur OFFSCREEN-Bitmap
    ''' <summary>
    ''' Set by ProcessUpEvent after a valid release. Aktualisieren raises the click and clears the
    ''' flag once all mouse buttons are up.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    ''' <summary>
    ''' Button and position of that release, handed to OnClick by the deferred call.
    ''' </summary>
    Private m_mouseEventArgs As MouseEventArgs

    ''' <remarks>
    ''' Der Wert kann nicht gesetzt werden!
    ''' </remarks>
    Public Overloads ReadOnly Property Text() As String
        Get
            ' Returns the cached string, so it reflects PVWert only as of the last FormatiereWert
            ' call.
            Return m_strDatum
        End Get
    End Property

    Public Property Textparameter() As Integer()
        Get
            Return m_TextParameter
        End Get
        Set(ByVal Value As Integer())
            ' Replaces the array reference without Invalidate, so new styles show at the next
            ' repaint. The array needs at least three entries, because index 2 is read.
            m_TextParameter = Value
        End Set
    End Property


    ''' <summary>
    ''' Hintergrundfarbe
    ''' </summary>
    Public Shadows Property Hintergrundfarbe() As Color
        Get
            Return m_Hintergrund
        End Get
        Set(ByVal Value As Color)
            m_Hintergrund = Value
        End Set
    End Property

    ''' <summary>
    ''' Vordergrundfarbe
    ''' </summary>
    Public Shadows Property Vordergrundfarbe() As Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal Value As Color)
            m_Vordergrund = Value
        End Set
    End Property

    ''' <summary>
    ''' Darstellung_3D
    ''' </summary>
    Public Shadows Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            ' Repaints at once, because the border and the text insets depend on this flag.
            Invalidate()
        End Set
    End Property


    Public Shadows Property Sprache() As Integer
        Get
            ' Reads and writes a project-wide setting, so a change through one control switches
            ' the language for everything that reads Projekt.AktuelleSprache.
            Return ModGlobal.Projekt.AktuelleSprache
        End Get
        Set(ByVal Value As Integer)
            ModGlobal.Projekt.AktuelleSprache = Value
        End Set
    End Property

    ''' <summary>
    ''' Schriftgrößen
    ''' </summary>
    Public Property Schriftgrößen() As Integer()
        Get
            Return m_Schriftgrößen
        End Get
        Set(ByVal Value As Integer())
            m_Schriftgrößen = Value
        End Set
    End Property


    Public Property Schriftarten() As String()
        Get
            Return m_Schriftarten
        End Get
        Set(ByVal Value As String())
            m_Schriftarten = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The external list is used whenever FieldFontEx exists with more than three entries; it is
    ''' then indexed by the language without a cap. The other font getters and both Hole functions
    ''' repeat the same selection.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Dim use_int As Boolean            'True wenn Interpreter aktiv ist
            Dim index As Integer
            use_int = False
            GetFontName = ""

            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                '--- Bereich prüfen
                index = Projekt.AktuelleSprache
                ' Caps only from above: language 5 reads slot 2, while a negative index is left as
                ' it is.
                If index > 2 Then index = 2
                GetFontName = m_Schriftarten(index)
            Else
                ' Schriftart aus der externen Liste
                GetFontName = CStr(ModGlobal.glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            End If
        End Get
    End Property

    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim use_int As Boolean            'True wenn Interpreter aktiv ist
            Dim index As Integer
            use_int = False
            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                '--- Bereich prüfen
                index = Projekt.AktuelleSprache
                If index > 2 Then index = 2
                GetFontStyleInteger = m_TextParameter(index)
            Else
                ' Schriftart aus der externen Liste
                GetFontStyleInteger = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property

    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            Dim index As Integer
            Dim fstyle As Integer
            Dim use_int As Boolean

            use_int = False
            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                '--- Bereich prüfen
                index = Projekt.AktuelleSprache
                If index > 2 Then index = 2
                fstyle = m_TextParameter(index)
            Else
                fstyle = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
            ' Decodes the mask starting from Regular (0): fstyle 5 gives Bold Or Strikeout, and
            ' fstyle 0 stays Regular. This line assigns rather than ORs, so it must remain the
            ' first of the four.
            If (fstyle And 1) <> 0 Then GetFontStyle = FontStyle.Bold
            If (fstyle And 2) <> 0 Then GetFontStyle = GetFontStyle Or FontStyle.Italic
            If (fstyle And 4) <> 0 Then GetFontStyle = GetFontStyle Or FontStyle.Strikeout
            If (fstyle And 8) <> 0 Then GetFontStyle = GetFontStyle Or FontStyle.Underline
        End Get
    End Property

    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim use_int As Boolean            'True wenn Interpreter aktiv ist
            Dim index As Integer
            use_int = False

            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                '--- Bereich prüfen
                index = Projekt.AktuelleSprache
                If index > 2 Then index = 2
                GetFontSize = m_Schriftgrößen(index)
            Else
                ' Schriftart aus der externen Liste
                GetFontSize = FieldFontEx(Projekt.AktuelleSprache).FontSize
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the foreground colour with red in the low byte. On a little-endian machine ToArgb
    ''' yields the bytes B, G, R, A; these are reordered to R, G, B, 0. Example: pure red FFFF0000
    ''' gives bytes 00, 00, FF, FF and a result of 255 (0x000000FF). The value is passed to
    ''' CFont.DrawTextExt for rotated text.
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim _Color As Integer
            Dim bArray() As Byte
            Dim bArray1(3) As Byte

            _Color = Vordergrundfarbe.ToArgb
            bArray = System.BitConverter.GetBytes(_Color)
            bArray(3) = CByte(0)

            bArray1(0) = bArray(2)
            bArray1(1) = bArray(1)
            bArray1(2) = bArray(0)
            GetForeColor = System.BitConverter.ToInt32(bArray1, 0)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a new Font from the same source selection as the getters, and the caller must dispose
    ''' it. Any failure, such as an unknown family, a missing array entry or an index out of range,
    ''' is swallowed and returns Nothing, so callers can switch to HoleErsatzSchriftart.
    ''' </summary>
    Public Function HoleSchriftart() As Font
        Dim schrift As Font

        Try
            Dim pr_name As String
            ' Stays at its default Regular unless one of the bits below sets it.
            Dim box_style As FontStyle
            Dim use_int As Boolean            'True wenn Interpreter aktiv ist

            use_int = False
            pr_name = ""

            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                Dim sprachIndex As Integer = Projekt.AktuelleSprache
                If sprachIndex > 2 Then sprachIndex = 2

                pr_name = m_Schriftarten(sprachIndex)

                If (m_TextParameter(sprachIndex) And 1) <> 0 Then box_style = FontStyle.Bold
                If (m_TextParameter(sprachIndex) And 2) <> 0 Then box_style = box_style Or FontStyle.Italic
                If (m_TextParameter(sprachIndex) And 4) <> 0 Then box_style = box_style Or FontStyle.Strikeout
                If (m_TextParameter(sprachIndex) And 8) <> 0 Then box_style = box_style Or FontStyle.Underline
                schrift = New Font(pr_name, m_Schriftgrößen(sprachIndex), box_style)
            Else
                ' Schriftart aus der externen Liste
                pr_name = CStr(ModGlobal.glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then box_style = FontStyle.Bold
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then box_style = box_style Or FontStyle.Italic
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then box_style = box_style Or FontStyle.Strikeout
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then box_style = box_style Or FontStyle.Underline
                schrift = New Font(pr_name, FieldFontEx(Projekt.AktuelleSprache).FontSize, box_style)
            End If
        Catch
            schrift = Nothing
        End Try

        Return schrift
    End Function

    ''' <summary>
    ''' Uses the same size and style as HoleSchriftart but a fixed family name; callers use it when
    ''' the configured font could not be created. It also returns Nothing on failure.
    ''' </summary>
    Public Function HoleErsatzSchriftart() As Font
        Dim schrift As Font

        Try
            Dim pr_name As String
            Dim box_style As FontStyle
            Dim use_int As Boolean            'True wenn Interpreter aktiv ist

            use_int = False
            ' Only the family is fixed here; size and style still come from the configured source.
            pr_name = "Microsoft Sans Serif"

            If FieldFontEx Is Nothing Then
                use_int = False
            Else
                If FieldFontEx.Length > 3 Then
                    use_int = True
                End If
            End If

            If Not use_int Then
                ' Schriftart aus der internen Liste
                Dim sprachIndex As Integer = Projekt.AktuelleSprache
                If sprachIndex > 2 Then sprachIndex = 2

                If (m_TextParameter(sprachIndex) And 1) <> 0 Then box_style = FontStyle.Bold
                If (m_TextParameter(sprachIndex) And 2) <> 0 Then box_style = box_style Or FontStyle.Italic
                If (m_TextParameter(sprachIndex) And 4) <> 0 Then box_style = box_style Or FontStyle.Strikeout
                If (m_TextParameter(sprachIndex) And 8) <> 0 Then box_style = box_style Or FontStyle.Underline
                schrift = New Font(pr_name, m_Schriftgrößen(sprachIndex), box_style)
            Else
                ' Schriftart aus der externen Liste
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then box_style = FontStyle.Bold
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then box_style = box_style Or FontStyle.Italic
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then box_style = box_style Or FontStyle.Strikeout
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then box_style = box_style Or FontStyle.Underline
                schrift = New Font(pr_name, FieldFontEx(Projekt.AktuelleSprache).FontSize, box_style)
            End If
        Catch
            schrift = Nothing
        End Try

        Return schrift
    End Function

    ''' <summary>
    ''' Pads PVWert to four digits and inserts a dot after the second: 1203 becomes "12.03" and 305
    ''' becomes "03.05". A value above 9999 keeps all its digits, so 12345 becomes "12.345". A
    ''' negative value or any exception returns "--.--" and leaves m_strDatum unchanged.
    ''' </summary>
    Public Function FormatiereWert() As String
        Try
            If Me.PVWert < 0 Then
                Return "--.--"
            End If
            Dim wert As String = Me.PVWert.ToString("D4")
            wert = wert.Insert(2, ".")
            ' Caches the text for the Text property; this is reached only on success.
            m_strDatum = wert
            Return wert
        Catch ex As Exception
            Return "--.--"
        End Try
    End Function

    ''' <summary>
    ''' Draws the control into a caller's bitmap, using Left and Top as offsets so the drawing lands
    ''' in the parent's coordinates. Errors are swallowed, which can leave the bitmap partly drawn.
    ''' </summary>
    Public Overloads Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Try
            ' Controls with Rounded above zero are not drawn by this path.
            If (Rounded > 0) Then Exit Sub
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(m_Bitmap)
            ' Copies the configured colours into the inherited properties that the drawing helpers
            ' read.
            ForeColor = Vordergrundfarbe
            BackColor = Hintergrundfarbe

            ' Transparent skips the fill effect here and also the text below, so only the optional
            ' 3D border is drawn.
            If Transparent Then
            Else
                ModRegion.DrawEffect(g, CType(Effects, ModRegion.FieldEffect), Left, Top, Width, Height, BackColor, ForeColor)
            End If
            If Darstellung_3D Then
                ' Uses border style 1 for input fields and 0 otherwise; unlike OnPaint, the
                ' pressed state is not considered here.
                If Eingabefeld Then
                    ModRegion.Draw3DBorder(g, Left, Top, Width, Height, 1)
                Else
                    ModRegion.Draw3DBorder(g, Left, Top, Width, Height, 0)
                End If
            End If
            If Not Transparent Then
                'Draw text on top
                Dim h As Integer
                Dim anzeigeText As String = FormatiereWert()
                Dim w As Integer
                Dim x As Integer = Left
                Dim y As Integer = Top
                ' Insets keep the text off the 3D border. Example: a 3D field of 100x20 at (10,5)
                ' gets a text box at (12,7) sized 94x16. OnPaint subtracts 4 from the width
                ' instead of 6.
                If Darstellung_3D Then
                    x = x + 2
                    y = y + 2
                    w = Width - 6
                    h = Height - 4
                Else
                    x = x + 0
                    y = y + 0
                    w = Width - 2
                    h = Height
                End If
                ' On Windows CE two more pixels come off the width.
                If System.Environment.OSVersion.Platform = PlatformID.WinCE Then w = w - 2

                Dim hwnd As IntPtr
                ' Rotated text goes through CFont.DrawTextExt with the angle in degrees, so
                ' TextWinkel 1 gives 90. Exit Sub leaves the Using block, and the Graphics is
                ' still disposed.
                If TextWinkel > 0 Then
                    hwnd = IntPtr.Zero
                    ' The handle comes from ModGlobal.fr, not from this control.
                    hwnd = ModAPIWrapper.GetHwnd(ModGlobal.fr)
                    CFont.DrawTextExt(g, hwnd, anzeigeText, Me.GetFontName, Me.GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, x, y, w, h, 2)
                    Exit Sub
                End If

                Dim zeichenfont As Font = HoleSchriftart()
                If zeichenfont Is Nothing Then
                    zeichenfont = HoleErsatzSchriftart()
                End If
                ModGlobal.DrawStringWordWrapped(g, anzeigeText, x, y, w, h, ForeColor, zeichenfont, 2)
                ' The font is created on each call and disposed right after the text is drawn.
                zeichenfont.Dispose()
            End If
            End Using
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Left empty so no default background erase happens; OnPaint paints the whole area itself.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Paints into the control's own window. Nothing is drawn while Clear_Active is set or while
    ''' the global m_Aktualisieren is False.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If ModGlobal.Clear_Active Then
            'alles Zeichnen verhindern.
            Exit Sub
        End If

        If ModGlobal.m_Aktualisieren = False Then
            Exit Sub
        End If

        BackColor = Hintergrundfarbe


        Dim w As Integer
        Dim anzeigeText As String
        Dim y As Integer
        Dim x As Integer
        Dim h As Integer

        If Transparent Then
            If Me.Hintergrundbild IsNot Nothing Then
                ' Imitates transparency by copying the part of Hintergrundbild that lies under the
                ' control (source rectangle at Left, Top) into the client area. Without an image,
                ' nothing is drawn there.
                e.Graphics.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            End If
        Else
            ModRegion.DrawEffect(Me, e.Graphics)
        End If
        If m_3DDarstellung Then
            ' A pressed input field gets border style 0 so it looks pushed in; the repaint after
            ' release draws style 1 again.
            If Me.Eingabefeld And Not Me.bMouseDown Then
                ModRegion.Draw3DBorder(Me, e.Graphics, 1)
            Else
                ModRegion.Draw3DBorder(Me, e.Graphics, 0)
            End If
        End If
        'Draw text on top
        anzeigeText = FormatiereWert()
        If Darstellung_3D Then
            x = 2
            y = 2
            w = Me.Width - 4
            h = Me.Height - 4
        Else
            x = 0
            y = 0
            w = Me.Width
            h = Me.Height
        End If


        ' In the rotated branch the inactive, invalid and input-frame marks are drawn before the
        ' text, so the text lies over them. Group markers are not drawn in this branch.
        If TextWinkel > 0 Then
            'Transparent Textausrichtung
            If Me.StatusAdresse.BitAnzahl > 0 Then
                DrawInactive(e.Graphics)
            End If

            If Me.ValueIsInvalid Then
                DrawInvalidOnlineValue(e.Graphics, Width, Height, Me.ForeColor)
            End If

            If Me.IsCurrentInputField AndAlso Not bMouseDown Then
                DrawInputFrame(e.Graphics, Me.Width, Me.Height)
            End If

            Dim hwnd As IntPtr
            hwnd = IntPtr.Zero
            hwnd = ModAPIWrapper.GetHwnd(Me)
            CFont.DrawTextExt(e.Graphics, hwnd, anzeigeText, Me.GetFontName, Me.GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, x, y, w, h, 1)
        Else
            Dim zeichenfont As Font
            zeichenfont = HoleSchriftart()

            If zeichenfont Is Nothing Then
                'Versuchen, den Text darzustellen
                zeichenfont = HoleErsatzSchriftart()
            End If
            ' Non-rotated text is drawn first, so the status marks that follow lie on top of it.
            ModGlobal.DrawStringWordWrapped(e.Graphics, anzeigeText, x, y, w, h, Vordergrundfarbe, zeichenfont, 1)
            If Not zeichenfont Is Nothing Then
                zeichenfont.Dispose()
            End If
            ' DrawInactive is called whenever a status address with bits is configured.
            If Me.StatusAdresse.BitAnzahl > 0 Then
                DrawInactive(e.Graphics)
            End If

            If ValueIsInvalid() Then
                DrawInvalidOnlineValue(e.Graphics, Width, Height, Me.ForeColor)
            End If

            If IsCurrentInputField() AndAlso Not bMouseDown Then
                DrawInputFrame(e.Graphics, Me.Width, Me.Height)
            End If

            ' During group editing, a groupable input field shows style 0, or style 2 when it is
            ' chosen. Outside group editing a chosen field shows style 1. A field inside a
            ' selection rectangle also shows style 1.
            If glb_GroupEditMode AndAlso Me.Eingabefeld Then
                If Me.FieldgroupableBlocked = False Then
                    If Me.GroupMode_Choosen = False Then
                        DrawGrouped(e.Graphics, 0)
                    Else
                        DrawGrouped(e.Graphics, 2)
                    End If
                End If
            End If

            If Not glb_GroupEditMode Then
                If GroupMode_Choosen AndAlso Me.FieldgroupableBlocked = False Then
                    DrawGrouped(e.Graphics, 1)
                End If
            End If

            If GroupMode_Rectangle Then
                If Me.FieldgroupableBlocked = False Then
                    DrawGrouped(e.Graphics, 1)
                End If
            End If
        End If

        ' The base painting runs last, after all custom drawing.
        MyBase.OnPaint(e)

    End Sub

    ''' <summary>
    ''' A touch-down already handled by OnTouchDown sets TouchDownHandled. The next mouse-down is
    ''' then skipped once and the flag is reset, so one press is not processed twice.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Me.TouchDownHandled Then
            ProcessDownEvent(e)
        Else             'Touch Down was handled by OnTouchDown
            Me.TouchDownHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Always clears the pressed look and repaints. It records no click; only ProcessUpEvent does
    ''' that.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        TouchUpHandled = False

        ModGlobal.SetzeSystemEreignisMaustaste(e)

        Me.SetMouseUpStatus()

        Me.bMouseDown = False
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Marks the control as pressed, so OnPaint draws the pushed border and hides the input frame
    ''' until release.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As MouseEventArgs)
        Me.SetMouseDownStatus()

        Me.bMouseDown = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Records a click only for an enabled input field that saw a down event and was released
    ''' inside the client area; a release at X equal to Width counts as outside. Aktualisieren
    ''' raises the click itself later.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)
        ModGlobal.SetzeSystemEreignisMaustaste(e)

        Me.SetMouseUpStatus()

        If Me.Eingabefeld Then
            If Me.bMouseDown Then
                Me.bMouseDown = False
                Me.Invalidate()

                If (e.X >= 0) AndAlso (e.Y >= 0) AndAlso (e.X < Me.Width) AndAlso (e.Y < Me.Height) Then
                    If IsEnabled() Then
                        ' Copies button and position, with click count and wheel delta 0, for the
                        ' deferred OnClick.
                        m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                        m_callOnClick = True
                    End If
                End If
            End If
        End If
    End Sub

    Private pr_Offset_Array As Integer = 0
    ''' <summary>
    ''' Negative values are clamped to 0, so setting -3 stores 0.
    ''' </summary>
    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            pr_Offset_Array = Value
        End Set
    End Property

    ''' <summary>
    ''' Polled update: it first raises a pending click, then reads value and limits, clamps the
    ''' value and invalidates only on change. Any exception, including an Int16 overflow in CShort,
    ''' ends the call silently.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try

            If m_callOnClick Then
                ' While any button is held, the click stays pending for a later call.
                If Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If
            End If

            Dim emValue As Boolean = False
            Dim maxwert As Int16
            Dim minwert As Int16
            Dim pv As Int16
            Dim textwert As String
            Dim tag_a, tag_c As Integer
            Dim tag_min_a, tag_min_c As Integer
            Dim tag_max_a, tag_max_c As Integer

            ' Without a configured process-value address, nothing else is read or updated.
            If Me.PVADResse.BitAnzahl = 0 Then Exit Sub
            pv = CShort(LesePVA(PVADResse))
            maxwert = CShort(LesePVA(MaxAdresse))
            minwert = CShort(LesePVA(MinAdresse))

            ' Splits the value into two two-digit parts. For pv 1203 the padded text is
            ' "00001203": Mid from position 5 gives tag_a 12, and the last two characters give
            ' tag_c 3. Leading digits of values longer than four digits are dropped here.
            textwert = "0000" & pv.ToString
            tag_a = CInt(Mid(textwert, textwert.Length - 3, 2))
            tag_c = CInt(Microsoft.VisualBasic.Right(textwert, 2))

            ' The comparison treats tag_c as the major part and tag_a as the minor one. With a
            ' minimum of 1503 (a 15, c 3), pv 1203 is below it because c is equal and 12 < 15, so
            ' pv becomes 1503. Pv 2002 is also below it, because 2 < 3.
            If Me.MinAdresse.BitAnzahl > 0 Then
                textwert = "0000" & minwert.ToString
                tag_min_a = CInt(Mid(textwert, textwert.Length - 3, 2))
                tag_min_c = CInt(Microsoft.VisualBasic.Right(textwert, 2))
                If tag_c < tag_min_c Then
                    pv = minwert
                Else
                    If tag_a < tag_min_a And tag_c = tag_min_c Then
                        pv = minwert
                    End If
                End If
            End If

            ' The maximum check runs after the minimum check, so a value outside both limits ends
            ' up as the maximum. A limit is applied only when its address has bits, although it is
            ' read either way.
            If Me.MaxAdresse.BitAnzahl > 0 Then
                textwert = "0000" & maxwert.ToString
                tag_max_a = CInt(Mid(textwert, textwert.Length - 3, 2))
                tag_max_c = CInt(Microsoft.VisualBasic.Right(textwert, 2))
                If tag_c > tag_max_c Then
                    pv = maxwert
                Else
                    If tag_a > tag_max_a And tag_c = tag_max_c Then
                        pv = maxwert
                    End If
                End If
            End If


            FormatiereWert()

            ' Compares against the cached limits and the current PVWert; unchanged readings cause
            ' no repaint.
            emValue = maxwert <> m_MaxWert Or _
            minwert <> m_MinWert Or _
            pv <> PVWert

            ' A change only in the validity state still forces a repaint.
            If ValueIsInvalid_Changed Then Invalidate()

            If emValue Then
                PVWert = pv
                m_MinWert = minwert
                m_MaxWert = maxwert
                ' Formats again after PVWert is assigned, so Text reflects the new value.
                FormatiereWert()

                Invalidate()

                If BinAmLayerAktualisieren Then
                    'Schon aktualisiert. Nicht neu aktualisieren.
                    Exit Sub
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Frees the offscreen bitmap and the control's region before the base class disposes the rest,
    ''' whatever the value of disposing.
    ''' </summary>
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        ModRegion.DeleteRegion(Me, RGN)
        MyBase.Dispose(disposing)
    End Sub

End Class
