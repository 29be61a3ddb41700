' Shows a numeric process value as formatted text in a Windows Forms control, with limit colours,
' blinking and click handling. Aktualisieren reads the value and its range and limit addresses
' through [Global].LesePVA. It skips work when nothing has changed. Otherwise it scales, clamps
' and limit-checks the value, sets the blink flag and leaves the result in m_strAnzeige before it
' invalidates the control. OnPaint, or PaintParent when drawing into a parent bitmap, picks
' colours from the limit state and blink phase and draws background, border, text and overlays. A
' release is turned into a click only later, in Aktualisieren, once no mouse button is held.
Imports VB = Microsoft.VisualBasic
Public Class CDezimal
    Inherits CSteuerelement


    ''' <summary>
    ''' True from ProcessDownEvent until the release, and cleared by OnMouseUp and ProcessUpEvent.
    ''' While it is set, OnPaint draws the raised 3D border instead of the sunken input border and
    ''' leaves out the input frame.
    ''' </summary>
    Dim bMouseDown As Boolean

#Region "Klassenvariablen"

    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Font style bits for each language, from index 0 to 2. The font getters clamp any language
    ''' number above 2 to index 2 before reading this array.
    ''' </summary>
    Private m_TextParameter As Integer() = New Integer(2) {}
    Private m_Blinken As Boolean
    Private m_BlinkZustand As Boolean
    ''' <summary>
    ''' Holds the scaled and clamped display value once Aktualisieren has finished. Before that,
    ''' during the method, it also holds intermediate raw and scaled values.
    ''' </summary>
    Public m_Wert As Double = 0
    ''' <summary>
    ''' Font names and sizes for each language, used when FieldFontEx has no more than 3 entries.
    ''' HoleSchriftart always reads index 0.
    ''' </summary>
    Private m_Schriftarten As String() = New String(3) {}
    Private m_Schriftgrößen As Integer() = New Integer(3) {}
    Private m_Texte As String() = New String(3) {}
    ''' <summary>
    ''' Colours indexed by limit state: 0 is normal, 1 means the minimum limit is reached and 2
    ''' means the maximum limit is reached. The blink phase decides which of the two arrays serves
    ''' as background and which as text colour.
    ''' </summary>
    Private m_Hintergründe As Color() = New Color(3) {}
    Private m_Vordergründe As Color() = New Color(3) {}

    Private m_Darstellung As Integer
    Private m_Nachkommastellen As Integer
    Private m_Vorkommastellen As Integer

    Private m_MinGWAdr As ModGlobal.PVADR
    Private m_MaxGWAdr As ModGlobal.PVADR
    Private m_MaxGWErreicht As Boolean
    Private m_MinGWErreicht As Boolean

    Private m_MinGW As Double
    Private m_MaxGW As Double
    Private m_MinWert As Double
    Private m_MaxWert As Double

    Private m_Funktion As Integer
    ''' <summary>
    ''' The unscaled reading from the last full update, stored before Faktor and Offset are applied.
    ''' </summary>
    Private m_PVWert As Double

    Private dc As IntPtr
    ''' <summary>
    ''' Off-screen bitmap that OnPaint draws into and then copies to the screen in one step. It is
    ''' recreated whenever the client size changes and is disposed in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    Private gOff As Graphics
    Dim bH As New SolidBrush(Color.Black)


    Private penHighlight As New Pen(SystemColors.ControlLight)
    Private penBorder As New Pen(SystemColors.ControlLight)

    Private ticks As Long = 0

    ''' <summary>
    ''' The formatted text built by Aktualisieren and returned by Anzeige. OnPaint falls back to a
    ''' zero pattern when it is empty.
    ''' </summary>
    Private m_strAnzeige As String = String.Empty
    Private m_NebenAdressenBerechnung As Boolean
    ''' <summary>
    ''' Set after the first completed update. Together with a non-empty display string it lets
    ''' Aktualisieren return early when no address value has changed.
    ''' </summary>
    Public m_bInitialized As Boolean = False
    ''' <summary>
    ''' Text alignment: 0 is right, 1 is left and 2 is centred. Any other value is drawn
    ''' right-aligned.
    ''' </summary>
    Private m_iAusrichtung As Integer = 2

    ''' <summary>
    ''' Set by ProcessUpEvent when a valid release happens on an input field. Aktualisieren raises
    ''' the click from the stored arguments once all mouse buttons are up.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    Private m_mouseEventArgs As MouseEventArgs

#End Region
    Public Property Einheit() As String
        Get
            Return m_Einheit
        End Get
        Set(ByVal Value As String)
            m_Einheit = Value
        End Set
    End Property
    Public Property Ausrichtung() As Integer
        Get
            Return m_iAusrichtung
        End Get
        Set(ByVal Value As Integer)
            m_iAusrichtung = Value
        End Set
    End Property
#Region "Properties"
    Private m_Einheit As String = ""
    Public ReadOnly Property Anzeige() As String
        Get
            Return m_strAnzeige
        End Get
    End Property
    ''' <summary>
    ''' Pads the display text on the left to a fixed width and keeps only the rightmost characters.
    ''' The width is 10 for addresses wider than 16 bits and 6 for exactly 16 bits; any other width
    ''' gives an empty string. For example, "12.5" on a 16-bit address becomes "  12.5".
    ''' </summary>
    Public ReadOnly Property AnzeigeProtokoll() As String
        Get

            If PVADResse.BitAnzahl > 16 Then
                Return VB.Right(Space(10) & m_strAnzeige, 10)
            Else
                If PVADResse.BitAnzahl = 16 Then
                    Return VB.Right(Space(6) & m_strAnzeige, 6)
                Else
                    Return ""
                End If
            End If

        End Get
    End Property

    Public ReadOnly Property Blinken() As Boolean
        Get
            Return m_Blinken
        End Get
    End Property

    Public Property Funktion() As Integer
        Get
            Return m_Funktion
        End Get
        Set(ByVal Value As Integer)
            m_Funktion = Value
        End Set
    End Property

    Public Property NebenAdressenBerechnung() As Boolean
        Get
            Return m_NebenAdressenBerechnung
        End Get
        Set(ByVal Value As Boolean)
            m_NebenAdressenBerechnung = Value
        End Set
    End Property
    Public Property MinGWAdresse() As PVADR
        Get
            Return m_MinGWAdr
        End Get
        Set(ByVal Value As PVADR)
            m_MinGWAdr = Value
        End Set
    End Property
    Public Property MaxGWAdresse() As PVADR
        Get
            Return m_MaxGWAdr
        End Get
        Set(ByVal Value As PVADR)
            m_MaxGWAdr = Value
        End Set
    End Property

    Public Property Nachkommastellen() As Integer
        Get
            Return m_Nachkommastellen
        End Get
        Set(ByVal Value As Integer)
            m_Nachkommastellen = Value
        End Set
    End Property

    Public Property Vorkommastellen() As Integer
        Get
            Return m_Vorkommastellen
        End Get
        Set(ByVal Value As Integer)
            m_Vorkommastellen = Value
        End Set
    End Property

    Public Property Darstellung() As Integer
        Get
            Return m_Darstellung
        End Get
        Set(ByVal Value As Integer)

            m_Darstellung = Value
            Invalidate()
        End Set
    End Property

    Public Property Textparameter() As Integer()
        Get
            Return m_TextParameter
        End Get
        Set(ByVal Value As Integer())
            m_TextParameter = Value
        End Set
    End Property

    Public Property Hintergrundfarben() As System.Drawing.Color()
        Get
            Return m_Hintergründe
        End Get
        Set(ByVal Value() As Color)
            m_Hintergründe = Value
        End Set
    End Property

    Public Property Vordergrundfarben() As System.Drawing.Color()
        Get
            Return m_Vordergründe
        End Get
        Set(ByVal Value() As Color)
            m_Vordergründe = Value
        End Set
    End Property

    ''' <summary>
    ''' Each bit of this byte selects blinking for one limit state: bit 0 for normal, bit 1 for the
    ''' minimum limit and bit 2 for the maximum limit. The setter recomputes m_Blinken from the
    ''' current limit flags right away.
    ''' </summary>
    Public Overrides Property FüNull() As Byte
        Get
            Return m_FüNull
        End Get
        Set(ByVal Value As Byte)
            m_FüNull = Value
            Dim ZustandsNr As Integer = 0
            If m_MaxGWErreicht Then
                ZustandsNr = 2
            Else
                If m_MinGWErreicht Then
                    ZustandsNr = 1
                End If
            End If
            ' Example: with the value 4 and the maximum limit reached, ZustandsNr is 2, 2 ^ 2 is 4
            ' and 4 And 4 is non-zero, so blinking turns on. With the value 4 and no limit
            ' reached, 4 And 1 is 0, so blinking is off.
            If Convert.ToBoolean(FüNull And CInt(2 ^ ZustandsNr)) Then

                m_Blinken = True
            Else
                m_Blinken = False
            End If
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes Projekt.AktuelleSprache directly. The font getters and GetForeColor's font
    ''' partners index by that same value, so setting it here changes which entries they use.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Return Projekt.AktuelleSprache
        End Get
        Set(ByVal Value As Integer)
            Projekt.AktuelleSprache = Value
        End Set
    End Property

    Public Property Schriftgrößen() As Integer()
        Get
            Return m_Schriftgrößen
        End Get
        Set(ByVal Value() As Integer)
            m_Schriftgrößen = Value
        End Set
    End Property

    Public Property Schriftarten() As String()
        Get
            Return m_Schriftarten
        End Get
        Set(ByVal Value() As String)
            m_Schriftarten = Value
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the value and repaints, but it does not rebuild m_strAnzeige. Only
    ''' Aktualisieren updates the displayed text.
    ''' </summary>
    Public Property Wert() As Single
        Get
            Return m_Wert
        End Get
        Set(ByVal Value As Single)
            m_Wert = Value
            Invalidate()
        End Set
    End Property
    Public ReadOnly Property MaxGW() As Decimal
        Get
            Return m_MaxGW
        End Get
    End Property
    Public ReadOnly Property MinGW() As Decimal
        Get
            Return m_MinGW
        End Get
    End Property
    ''' <summary>
    ''' The font name comes from FieldFontEx, through glbFieldFontList, when that array has more
    ''' than 3 entries; the entry is indexed by the current language. Otherwise it comes from
    ''' Schriftarten, with the language clamped to 2. The same selection rule is repeated in
    ''' GetFontStyleInteger, GetFontStyle and GetFontSize, so they must stay in step.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get

            Dim Schriftart As String
            Dim m_UseFontEx As Boolean = False
            Schriftart = ""
            If Me.FieldFontEx Is Nothing Then
                m_UseFontEx = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    m_UseFontEx = True
                End If
            End If
            If m_UseFontEx = False Then
                Dim iNr As Integer = Projekt.AktuelleSprache
                ' Caps the index because the per-language style array has three entries, 0 to 2.
                ' Language 3 or higher falls back to the third entry.
                If iNr > 2 Then iNr = 2
                Schriftart = Me.Schriftarten(iNr)
            Else
                Schriftart = CType(glbFieldFontList(Me.FieldFontEx(Projekt.AktuelleSprache).FontNR), String)
            End If


            Return Schriftart


        End Get
    End Property
    ''' <summary>
    ''' Returns the raw style integer without converting it into FontStyle flags.
    ''' </summary>
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim m_UseFontEx As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                m_UseFontEx = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    m_UseFontEx = True
                End If
            End If
            If m_UseFontEx = False Then
                Dim iNr As Integer = Projekt.AktuelleSprache
                If iNr > 2 Then iNr = 2
                Return Me.Textparameter(iNr)
            Else
                Return Me.FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property
    ''' <summary>
    ''' Masks the stored integer against the four FontStyle bits and collects them into a FontStyle
    ''' value. Any other bits in the integer are dropped.
    ''' </summary>
    Public ReadOnly Property GetFontStyle() As System.Drawing.FontStyle
        Get
            Dim fsFontstyle As FontStyle
            Dim iFontInteger As Integer
            Dim m_UseFontEx As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                m_UseFontEx = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    m_UseFontEx = True
                End If
            End If
            If m_UseFontEx = False Then
                Dim iNr As Integer = Projekt.AktuelleSprache
                If iNr > 2 Then iNr = 2
                iFontInteger = Me.Textparameter(iNr)
            Else
                iFontInteger = Me.FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
            ' Example: a stored value of 3 matches Bold (1) and Italic (2), so the result is Bold
            ' Or Italic.
            If Convert.ToBoolean(iFontInteger And FontStyle.Bold) Then fsFontstyle = fsFontstyle Or FontStyle.Bold
            If Convert.ToBoolean(iFontInteger And FontStyle.Italic) Then fsFontstyle = fsFontstyle Or FontStyle.Italic
            If Convert.ToBoolean(iFontInteger And FontStyle.Strikeout) Then fsFontstyle = fsFontstyle Or FontStyle.Strikeout
            If Convert.ToBoolean(iFontInteger And FontStyle.Underline) Then fsFontstyle = fsFontstyle Or FontStyle.Underline
            Return fsFontstyle
        End Get
    End Property
    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim m_UseFontEx As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                m_UseFontEx = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    m_UseFontEx = True
                End If
            End If
            If m_UseFontEx = False Then
                Dim iNr As Integer = Projekt.AktuelleSprache
                If iNr > 2 Then iNr = 2
                Return Schriftgrößen(iNr)
            Else
                Return Me.FieldFontEx(Projekt.AktuelleSprache).Fontsize

            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the current text colour as a Win32 COLORREF value (0x00BBGGRR), as the rotated-text
    ''' drawing call expects. The blink phase chooses between the two colour arrays, and IndexSetzen
    ''' chooses the entry.
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim iFarbe As Integer
            Dim vBuff() As Byte
            Dim vBuff2() As Byte
            If m_BlinkZustand Then
                iFarbe = Vordergrundfarben(Me.IndexSetzen(Me.m_Vordergründe)).ToArgb
            Else

                iFarbe = Hintergrundfarben(Me.IndexSetzen(Me.m_Hintergründe)).ToArgb
            End If
            ' ToArgb yields 0xAARRGGBB, so the little-endian byte array is blue, green, red,
            ' alpha. The alpha byte is cleared before the reorder.
            vBuff = BitConverter.GetBytes(iFarbe)

            vBuff(3) = 0
            ReDim vBuff2(3)

            ' Puts red into the lowest byte and blue into the third byte. Example: opaque pure red
            ' 0xFFFF0000 becomes 0x000000FF.
            vBuff2(0) = vBuff(2)
            vBuff2(1) = vBuff(1)
            vBuff2(2) = vBuff(0)
            Return BitConverter.ToInt32(vBuff2, 0)


        End Get
    End Property
#End Region


#Region "Methoden"

    ''' <summary>
    ''' With m_Blinken still False, this call puts the blink phase into its steady True state. A new
    ''' control therefore starts with background from Hintergrundfarben and text from
    ''' Vordergrundfarben.
    ''' </summary>
    Public Sub New()
        BlinkenEinAus(Me.m_Blinken)
    End Sub
    ''' <summary>
    ''' Builds the font for unrotated text. It always takes font name, size and style bits from
    ''' index 0, whatever the current language is.
    ''' </summary>
    Private Function HoleSchriftart() As Font

        Dim fsFontstyle As FontStyle

        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Bold) Then fsFontstyle = fsFontstyle Or FontStyle.Bold
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Italic) Then fsFontstyle = fsFontstyle Or FontStyle.Italic
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Strikeout) Then fsFontstyle = fsFontstyle Or FontStyle.Strikeout
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Underline) Then fsFontstyle = fsFontstyle Or FontStyle.Underline
        Return New Font(Me.Schriftarten(0), Me.Schriftgrößen(0), fsFontstyle)

    End Function

    ''' <summary>
    ''' Same style bits and size as HoleSchriftart, but with the fixed system font name. The paint
    ''' routines use it only when HoleSchriftart returned Nothing.
    ''' </summary>
    Private Function HoleErsatzSchriftart() As Font

        Dim fsFontstyle As FontStyle
        Dim strErsatzschriftart As String = "Microsoft Sans Serif"

        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Bold) Then fsFontstyle = fsFontstyle Or FontStyle.Bold
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Italic) Then fsFontstyle = fsFontstyle Or FontStyle.Italic
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Strikeout) Then fsFontstyle = fsFontstyle Or FontStyle.Strikeout
        If Convert.ToBoolean(Me.Textparameter(0) And FontStyle.Underline) Then fsFontstyle = fsFontstyle Or FontStyle.Underline
        Return New Font(strErsatzschriftart, Me.Schriftgrößen(0), fsFontstyle)

    End Function

    ''' <summary>
    ''' Pads with zeros up to iBreite characters, counting a leading minus sign in the width.
    ''' Example: "-5" with width 3 becomes "-05", and "7" with width 3 becomes "007". Strings
    ''' already long enough are returned unchanged.
    ''' </summary>
    Private Function VorkommaAuffüllen(ByVal strZahl As String, ByVal iBreite As Integer) As String
        If strZahl.StartsWith("-") Then
            Return "-" & strZahl.Substring(1).PadLeft(iBreite - 1, "0"c)
        End If
        Return strZahl.PadLeft(iBreite, "0"c)
    End Function

    ''' <summary>
    ''' Flips the blink phase and repaints. The colour choice in OnPaint and PaintParent swaps
    ''' foreground and background on each call.
    ''' </summary>
    Public Sub BlinkzustandWechseln()
        m_BlinkZustand = Not m_BlinkZustand
        Invalidate()
    End Sub

    ''' <summary>
    ''' Turning blinking off also forces the phase to True, so a control that stops blinking never
    ''' stays stuck with swapped colours. Turning it on only sets the flag and leaves the phase
    ''' alone.
    ''' </summary>
    Private Sub BlinkenEinAus(ByVal EinAus As Boolean)
        If EinAus = False Then
            m_Blinken = False
            If m_BlinkZustand = False Then

                BlinkzustandWechseln()
            End If
        Else
            m_Blinken = True
        End If
    End Sub


    ''' <summary>
    ''' Draws the control into a bitmap that belongs to the parent, at the control's Left and Top
    ''' position, instead of into the control itself. Any exception is swallowed, and the Graphics
    ''' object is always disposed.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Dim g As Graphics = Nothing
        Try
            ' Refreshes the value first so that the bitmap shows the current text and limit
            ' colours.
            Me.Aktualisieren()
            ' Controls with rounded corners are not drawn by this routine at all.
            If Me.Rounded > 0 Then
                Return

            End If


            g = Graphics.FromImage(m_Bitmap)
            Dim iHintergrundNr As Integer = 0

            If Me.m_MaxGWErreicht Then
                iHintergrundNr = 2
            Else
                If Me.m_MinGWErreicht Then
                    iHintergrundNr = 1
                End If
            End If
            Dim iBorder As Integer = Me.Feldnummer


            ' Index 0, 1 or 2 comes from the limit flags, and the maximum limit wins. In the True
            ' blink phase the background comes from Hintergrundfarben; in the False phase the two
            ' arrays swap roles.
            If m_BlinkZustand Then
                If Me.Transparent = False Then
                    BackColor = Hintergrundfarben(iHintergrundNr)
                End If
                ForeColor = Vordergrundfarben(iHintergrundNr)
            Else
                If Me.Transparent = False Then
                    BackColor = Vordergrundfarben(iHintergrundNr)
                End If
                ForeColor = Hintergrundfarben(iHintergrundNr)
            End If
            If m_BlinkZustand Then
                If Me.Transparent = False Then
                    BackColor = Hintergrundfarben(iHintergrundNr)
                End If
                ForeColor = Vordergrundfarben(iHintergrundNr)
            Else
                If Me.Transparent = False Then
                    BackColor = Vordergrundfarben(iHintergrundNr)
                End If
                ForeColor = Hintergrundfarben(iHintergrundNr)
            End If
            Dim bDisabled As Boolean = False


            ' Hintergrund zeichnen
            If Me.Transparent Then

            Else
                ' Coordinates here are the control's position in the parent, not 0,0, because the
                ' target is the parent's bitmap.
                DrawEffect(g, Effects, Left, Top, Width, Height, BackColor, ForeColor)
            End If

            ' Rahmen: Effekt oder 3D
            If Darstellung_3D Then
                If Eingabefeld Then
                    Draw3DBorder(g, Left, Top, Width, Height, 1)
                Else
                    Draw3DBorder(g, Left, Top, Width, Height, 0)
                End If
            End If


            '----Text------------------------------
            Dim strAnzeige As String

            If Not Me.Transparent Then
                strAnzeige = Me.Anzeige

                Dim x, y, wdth, hght As Integer

                x = Left
                y = Top

                If Darstellung_3D Then
                    x = x + 2
                    y = y + 2
                    wdth = Width - 6
                    hght = Height - 4
                Else
                    x = x + 0
                    y = y + 0
                    wdth = Width - 2
                    hght = Height
                End If

                ' On Windows CE the text rectangle is narrowed by two more pixels.
                If Environment.OSVersion.Platform = PlatformID.WinCE Then
                    wdth = wdth - 2
                End If
                Dim iAusrichtung As Integer
                ' Translates the stored alignment code into the DrawTextFormat value that both
                ' text routines take.
                Select Case Me.m_iAusrichtung
                    Case 0
                        iAusrichtung = DrawTextFormat.Right
                    Case 1
                        iAusrichtung = DrawTextFormat.Left
                    Case 2
                        iAusrichtung = DrawTextFormat.HorizontalCenter
                    Case Else
                        iAusrichtung = DrawTextFormat.Right
                End Select

                ' DrawTextString 
                If (Me.TextWinkel > 0) Then
                    Dim hdc As IntPtr = IntPtr.Zero
                    hdc = GetHwnd(fr)
                    ' Rotated text is drawn with a rotation of TextWinkel * 90. For example, a
                    ' TextWinkel of 1 rotates by 90. The device context comes from the parent form
                    ' fr, since drawing goes into the parent's bitmap.
                    CFont.DrawTextExt(g, hdc, strAnzeige, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, TextWinkel * 90, x, y, wdth, hght, iAusrichtung)
                Else
                    Dim myFont As Font
                    myFont = HoleSchriftart()
                    If myFont Is Nothing Then
                        myFont = HoleErsatzSchriftart()
                    End If

                    ' Uses this control's ForeColor, which was just set from the limit state and
                    ' blink phase. The font is disposed right after, because HoleSchriftart
                    ' creates a new Font on every call.
                    DrawStringWordWrapped(g, strAnzeige, x, y, wdth, hght, Me.ForeColor, myFont, iAusrichtung)
                    If Not myFont Is Nothing Then
                        myFont.Dispose()
                    End If
                End If

            End If


        Catch
        Finally
            ' Releases the Graphics that was created over the caller's bitmap; the bitmap itself
            ' stays owned by the caller.
            If Not g Is Nothing Then g.Dispose()
        End Try



    End Sub

    ' Paint
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        ' Nothing is drawn while Clear_Active is set or m_Aktualisieren is False. The previous
        ' screen content stays as it was.
        If Clear_Active Then
            Return
        End If

        If m_Aktualisieren = False Then
            Return
        End If

        Dim bChangeLocation As Boolean = False
        ' Static locals are kept per control instance across paints. A change in Left or Top marks
        ' the location as changed, so a transparent control fetches its background again.
        Static iAlteLinks As Integer = Left
        Static iAlteOben As Integer = Top

        If iAlteLinks <> Left Then
            iAlteLinks = Left
            bChangeLocation = True
        End If
        If iAlteOben <> Top Then
            iAlteOben = Top
            bChangeLocation = True
        End If

        ' Initialize m_bmpoff
        If m_bmpOff Is Nothing Then
            Try
                ' If the bitmap cannot be created, drawing falls back to e.Graphics directly.
                ' m_bmpOff then stays Nothing, and the final copy step is skipped.
                m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                gOff = Graphics.FromImage(m_bmpOff)
            Catch ex As Exception
                gOff = e.Graphics
            End Try
        Else

            ' Außengraphik gewechselt
            If (m_bmpOff.Width <> Me.ClientSize.Width) Or (m_bmpOff.Height <> Me.ClientSize.Height) Then
                ' On a size change, the old Graphics and bitmap are released before the new ones
                ' are made, and the location is treated as changed.
                If Not gOff Is Nothing Then gOff.Dispose()
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
                Try
                    m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                    gOff = Graphics.FromImage(m_bmpOff)
                Catch ex As Exception
                    gOff = e.Graphics
                End Try
                bChangeLocation = True
            End If
        End If

        If Me.Transparent Then
            If bChangeLocation Then

                ' The parent supplies the image behind this control. If it has none, the paint
                ' stops before anything is drawn.
                Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                If Me.Hintergrundbild Is Nothing Then Return

            End If


        End If
        Dim iHintergrundNr As Integer = 0

        ' The maximum flag is tested first, so it decides the index even if both flags were set.
        If Me.m_MaxGWErreicht Then
            iHintergrundNr = 2
        Else
            If Me.m_MinGWErreicht Then
                iHintergrundNr = 1
            End If
        End If
        Dim iBorder As Integer = Me.Feldnummer

        ' Sets BackColor and ForeColor from the limit index and blink phase. The rest of OnPaint
        ' draws with these values, including ForeColor for the text.
        If m_BlinkZustand Then
            If Me.Transparent = False Then
                BackColor = Hintergrundfarben(iHintergrundNr)
            End If
            ForeColor = Vordergrundfarben(iHintergrundNr)
        Else
            If Me.Transparent = False Then
                BackColor = Vordergrundfarben(iHintergrundNr)
            End If
            ForeColor = Hintergrundfarben(iHintergrundNr)
        End If
        Dim bDisabled As Boolean = False

        ' Hintergrund zeichnen
        If Me.Transparent Then
            If Not Hintergrundbild Is Nothing Then
                gOff.DrawImage(Hintergrundbild, ClientRectangle,
                               New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
            End If
        Else
            ' A transparent control copies its own rectangle out of the parent's background image.
            ' An opaque control draws its effect background instead.
            DrawEffect(Me, gOff)


        End If

        ' Rahmen: Effekt oder 3D
        If Darstellung_3D Then
            ' An input field shows the sunken border only while it is not pressed. A press
            ' switches it to the style-0 border, which gives visual feedback.
            If Eingabefeld And Not bMouseDown Then
                Draw3DBorder(Me, gOff, 1)
            Else
                Draw3DBorder(Me, gOff, 0)
            End If
        Else
            If Not Me.Transparent Then
                DrawEffect(Me, gOff)
            End If
        End If


        '----Text------------------------------
        Dim strAnzeige As String

        strAnzeige = Me.Anzeige

        ' When Aktualisieren has not produced any text yet, a zero pattern is shown instead. For
        ' example, 2 integer digits and 3 decimals give the format "00.000", formatted with the
        ' current culture's decimal separator. Errors in formatting are ignored.
        If strAnzeige Is Nothing OrElse strAnzeige = String.Empty Then
            Dim strFormat As String
            Try
                strFormat = New String("0"c, m_Vorkommastellen) & "." & New String("0"c, m_Nachkommastellen)
                strAnzeige = 0.0.ToString(strFormat)
                strFormat = Nothing
            Catch
            End Try
        End If
        ' The unit is appended directly, with no space, to whatever text is shown.
        If Me.Einheit.Length > 0 Then
            strAnzeige = strAnzeige & Me.Einheit
        End If


        Dim x, y, wdth, hght As Integer

        If m_BlinkZustand Then
            If Me.Transparent = False Then
                BackColor = Hintergrundfarben(iHintergrundNr)
            End If
            ForeColor = Vordergrundfarben(iHintergrundNr)
        Else
            If Me.Transparent = False Then
                BackColor = Vordergrundfarben(iHintergrundNr)
            End If
            ForeColor = Hintergrundfarben(iHintergrundNr)
        End If

        ' Coordinates are relative to the off-screen bitmap, so they start at 0,0, or at 2,2
        ' inside a 3D border.
        If Darstellung_3D Then
            x = 2
            y = 2
            wdth = Width - 4
            hght = Height - 4
        Else
            x = 0
            y = 0
            wdth = Width - 2
            hght = Height
        End If

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            wdth = wdth - 2
        End If

        Dim iAusrichtung As Integer
        Select Case Me.m_iAusrichtung
            Case 0
                iAusrichtung = DrawTextFormat.Right
            Case 1
                iAusrichtung = DrawTextFormat.Left
            Case 2
                iAusrichtung = DrawTextFormat.HorizontalCenter
            Case Else
                iAusrichtung = DrawTextFormat.Right
        End Select

        ' DrawTextString 
        If (Me.TextWinkel > 0) Then
            ' The inactive overlay is drawn only when a status address is configured, meaning its
            ' bit count is above zero.
            If Me.StatusAdresse.BitAnzahl > 0 Then
                Me.DrawInactive(gOff)
            End If

            ' In the rotated case, the bitmap is copied to the screen before the text call.
            ' DrawTextExt then receives both the off-screen Graphics and the control's device
            ' context.
            If Not m_bmpOff Is Nothing Then e.Graphics.DrawImage(m_bmpOff, 0, 0)
            Dim hdc As IntPtr = IntPtr.Zero
            hdc = GetHwnd(Me)
            CFont.DrawTextExt(gOff, hdc, strAnzeige, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, TextWinkel * 90, x, y, wdth, hght, iAusrichtung)
        Else
            Dim myFont As Font
            ' Unrotated path: text is drawn first, then the overlays, and the finished bitmap is
            ' copied to the screen once at the end.
            myFont = HoleSchriftart()
            If myFont Is Nothing Then
                myFont = HoleErsatzSchriftart()
            End If

            DrawStringWordWrapped(gOff, strAnzeige, x, y, wdth, hght, Me.ForeColor, myFont, iAusrichtung)
            If Not myFont Is Nothing Then
                myFont.Dispose()
            End If

            If m_bmpOff Is Nothing Then
            Else
                ' Overlays are drawn in a fixed order: inactive state, then the invalid-value
                ' marker, then the input frame, then the group-selection markings. Later ones are
                ' drawn over earlier ones.
                If Me.StatusAdresse.BitAnzahl > 0 Then
                    Me.DrawInactive(gOff)
                End If
                If Me.ValueIsInvalid() Then
                    Me.DrawInvalidOnlineValue(gOff, Me.Width, Me.Height, Me.ForeColor)
                End If
                ' The input frame is hidden while the field is pressed, in the same way as the 3D
                ' border.
                If Me.IsCurrentInputField() AndAlso Not bMouseDown Then
                    Me.DrawInputFrame(gOff, Me.Width, Me.Height)
                End If
                If Not Me.FieldgroupableBlocked Then
                    ' In group edit mode, input fields show style 0 when not chosen and style 2
                    ' when chosen. Outside that mode only chosen fields are marked, with style 1.
                    ' A rectangle selection always adds style 1. None of this is drawn when
                    ' FieldgroupableBlocked is set.
                    If glb_GroupEditMode And Me.Eingabefeld Then
                        'editfeld selectierbar
                        If Not Me.GroupMode_Choosen Then
                            DrawGrouped(gOff, 0)
                        Else
                            DrawGrouped(gOff, 2)
                        End If
                    End If
                    If Not glb_GroupEditMode AndAlso Me.GroupMode_Choosen Then
                        DrawGrouped(gOff, 1)
                    End If
                    If Me.GroupMode_Rectangle Then
                        DrawGrouped(gOff, 1)
                    End If
                End If
            End If
            ' The whole frame reaches the screen in a single copy.
            If Not m_bmpOff Is Nothing Then e.Graphics.DrawImage(m_bmpOff, 0, 0)
        End If


    End Sub
    ''' <summary>
    ''' If a touch down was already handled elsewhere, this mouse down only resets that flag. That
    ''' way the press is not processed twice.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Me.TouchDownHandled = False Then
            ProcessDownEvent(e)
        Else
            Me.TouchDownHandled = False
        End If
    End Sub
    ''' <summary>
    ''' A plain mouse release records the position, resets the press state and repaints. It does not
    ''' queue a click; only ProcessUpEvent does that.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Resetting events
        Me.TouchUpHandled = False

        ' schreiben der aktuellen Mausposition
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        bMouseDown = False
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Marks the control as pressed and repaints, so the border and input frame switch to their
    ''' pressed look.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As MouseEventArgs)
        SetMouseDownStatus()
        bMouseDown = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' A release counts as a click only for an input field that was pressed, when the pointer is
    ''' still inside the control's bounds and the control is enabled. The click is not raised here;
    ''' it is queued for Aktualisieren.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        If Eingabefeld Then
            If bMouseDown Then
                bMouseDown = False
                Me.Invalidate()

                ' Example: in a 100×30 control, a release at (120, 10) is outside the bounds and
                ' is dropped. A release at (50, 10) queues a click.
                If (e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height AndAlso Me.IsEnabled()) Then

                    ' Copies only the button and the position. The click count and wheel delta are
                    ' set to zero.
                    Me.m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                    Me.m_callOnClick = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Offset into an array of values. The setter clamps negative input to 0, so -3 is stored as 0.
    ''' </summary>
    Private pr_Offset_Array As Integer = 0

    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            End If
            pr_Offset_Array = value
        End Set
    End Property
    ''' <summary>
    ''' Turns the raw reading into m_strAnzeige, the limit flags and the blink state, then
    ''' invalidates the control. It returns early when there is no process address, or when nothing
    ''' it watches has changed since the last run. The 64-bit integer and unsigned modes go through
    ''' a separate Decimal path. All other modes go through Double: read, reinterpret by width and
    ''' Darstellung, clamp the raw value, scale, clamp again, limit-check, then format. All
    ''' exceptions are caught and dropped, which leaves the previous state in place.
    ''' </summary>
    Public Overrides Sub Aktualisieren()

        Dim bReturnValue As Boolean
        Dim bAktualisieren As Boolean

        Dim x As Double
        Dim dblWert As Double

        ' Static locals keep the last raw reading of each of the five addresses for each control
        ' instance. They start at 0, and so does the first comparison.
        Static lAlteMinimumAdresse As Long
        Static lAlteMaximumAdresse As Long
        Static lAlterMinimumGW As Long
        Static lAlterMaximumGW As Long
        Static lAlteAdresse As Long
        Try

            Dim dblWertMinimumAdresse As Double

            Dim dblWertMaximumAdresse As Double

            Dim dblWertMinimumGW As Double

            Dim dblWertMaximumGW As Double

            Dim iZustandsnummer As Integer

            ' A click queued by ProcessUpEvent is raised here, and only after every mouse button
            ' has been released. Until then the click stays queued.
            If Me.m_callOnClick Then
                If Me.MouseButtons = MouseButtons.None Then
                    Me.m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If
            End If
            ' Without a process address nothing is computed. The display text and flags keep
            ' whatever they held before.
            If Me.PVADResse.BitAnzahl = 0 Then
                Return
            End If

            Dim lWertMinimumAdresse As Long

            Dim lWertMaximumAdresse As Long

            Dim lWertMinimumGW As Long

            Dim lWertMaximumGW As Long
            Dim lAdresse As Long

            ' Reads five raw values: the value, the minimum and maximum display bounds, and the
            ' minimum and maximum limit values. Each one is compared with its last reading.
            lAdresse = [Global].LesePVA(Me.PVADResse)
            lWertMinimumAdresse = [Global].LesePVA(Me.MinAdresse)
            lWertMaximumAdresse = [Global].LesePVA(Me.MaxAdresse)
            lWertMinimumGW = [Global].LesePVA(Me.MinGWAdresse)
            lWertMaximumGW = [Global].LesePVA(Me.MaxGWAdresse)
            If (lAlteAdresse <> lAdresse) Then
                lAlteAdresse = lAdresse
                bAktualisieren = True
            End If
            If (lAlteMinimumAdresse <> lWertMinimumAdresse) Then
                lAlteMinimumAdresse = lWertMinimumAdresse
                bAktualisieren = True
            End If
            If (lAlteMaximumAdresse <> lWertMaximumAdresse) Then
                lAlteMaximumAdresse = lWertMaximumAdresse
                bAktualisieren = True
            End If
            If lAlterMinimumGW <> lWertMinimumGW Then
                lAlterMinimumGW = lWertMinimumGW
                bAktualisieren = True
            End If
            If lAlterMaximumGW <> lWertMaximumGW Then
                lAlterMaximumGW = lWertMaximumGW
                bAktualisieren = True
            End If

            ' A change in the invalid-value state also forces a rebuild, even when every address
            ' value is the same.
            If Me.ValueIsInvalid_Changed Then
                bAktualisieren = True
            End If
            ' Recomputes when something changed, when the display text is still empty, or when the
            ' first update has not finished yet.
            If (bAktualisieren = False) AndAlso Not m_strAnzeige = "" AndAlso (m_bInitialized = True) Then

                Return
            End If
#Region "longAnzeige"
            '----------------------------------------------------Display Number-------------------------------------------------

            If Me.PVADResse.BitAnzahl = 64 Then 'Ausnahme für dintklssign und dintklsunsign sowie sign
                ' For 64-bit addresses, modes 0 and 2 are formatted with Decimal arithmetic. Mode
                ' 1 falls through to the Double path below.
                Select Case Me.Darstellung
                    Case 0, 2
                        ' Here the limits are compared with the raw, unscaled reading. Both flags
                        ' are cleared first, then set from the current reading.
                        m_MaxGWErreicht = False
                        m_MinGWErreicht = False
                        If Me.m_MaxGWAdr.BitAnzahl > 0 And lAdresse > lWertMaximumGW Then
                            m_MaxGWErreicht = True
                            m_MinGWErreicht = False
                        End If
                        If Me.m_MinGWAdr.BitAnzahl > 0 And lAdresse < lWertMinimumGW Then
                            m_MinGWErreicht = True
                            m_MaxGWErreicht = False
                        End If
                        ' Scaling example: raw 1234 with Faktor 0.1 and Offset 0 gives 123.4. A
                        ' Faktor of 0 or 1 leaves the raw value unscaled; Offset is always added.
                        Dim B As Decimal = New Decimal(lAdresse)

                        ' If the scaling throws, B keeps whatever it held before the failing step,
                        ' and formatting continues with that.
                        Try

                            If Faktor <> 0 And Faktor <> 1 Then
                                B = B * Faktor
                            End If
                            B = B + CDec(Offset)
                        Catch
                        End Try

                        ' The display bounds are scaled only when NebenAdressenBerechnung is set.
                        ' The Offset is never added to them. Example: a maximum of 1000 with
                        ' Faktor 0.1 becomes 100, which clamps 123.4 down to 100. Without the flag
                        ' the bound stays 1000, and 123.4 passes through.
                        Dim E As Decimal = New Decimal(lWertMaximumAdresse)

                        Dim D As Decimal = New Decimal(lWertMinimumAdresse)

                        If Me.NebenAdressenBerechnung Then
                            If (Faktor <> 0) And (Faktor <> 1) Then

                                E = E * Faktor
                                D = D * Faktor
                            End If
                        Else

                        End If
                        ' Funktion 2 turns off clamping to the display bounds. Each bound applies
                        ' only when its address is configured.
                        If Me.MaxAdresse.BitAnzahl > 0 AndAlso Not Funktion = 2 Then
                            If B > E Then
                                B = E
                            End If
                        End If
                        If Me.MinAdresse.BitAnzahl > 0 AndAlso Not Funktion = 2 Then
                            If B < D Then
                                B = D
                            End If
                        End If
                        ' A state number of 2 for the maximum limit, 1 for the minimum limit or 0
                        ' otherwise selects the bit of FüNull that switches blinking on or off.
                        If m_MaxGWErreicht Then
                            iZustandsnummer = 2
                        Else
                            If m_MinGWErreicht Then
                                iZustandsnummer = 1
                            End If
                        End If
                        If (FüNull And CInt(2 ^ iZustandsnummer)) Then
                            BlinkenEinAus(True)
                        Else
                            BlinkenEinAus(False)
                        End If
                        ' Decimal.ToString keeps the scale of the calculation, so the number of
                        ' decimals comes from Faktor, not from Nachkommastellen. The string is
                        ' only zero-padded up to Vorkommastellen characters.
                        m_strAnzeige = B.ToString
                        If m_Vorkommastellen >= 1 Then
                            If m_strAnzeige.Length < m_Vorkommastellen Then
                                m_strAnzeige = VorkommaAuffüllen(m_strAnzeige, m_Vorkommastellen)
                            End If
                        End If
                        ' When BinAmLayerAktualisieren is set, the new text is kept but the
                        ' control is neither marked as initialized nor invalidated.
                        If BinAmLayerAktualisieren Then Return

                        If m_bInitialized = False Then
                            m_bInitialized = True
                        End If
                        Me.Invalidate()
                        bReturnValue = False
                        Return
                    ' Mode 1 on a 64-bit address is treated as a double-precision real and is
                    ' handled by the Double path below.
                    Case 1
                        ' weiter

                End Select


            End If
#End Region
            ' Starts from the raw integer reading, which the width- and mode-specific blocks below
            ' may replace.
            m_Wert = Convert.ToDouble(lAdresse)

            dblWertMinimumAdresse = Convert.ToDouble(lWertMinimumAdresse)

            dblWertMaximumAdresse = Convert.ToDouble(lWertMaximumAdresse)

            dblWertMinimumGW = Convert.ToDouble(lWertMinimumGW)

            dblWertMaximumGW = Convert.ToDouble(lWertMaximumGW)

            'Integer-Darstellung--------------------------------------------------------------------------------
            If Me.PVADResse.BitAnzahl <= 16 Then
                ' For addresses of 16 bits or fewer, mode 1 converts the raw reading through
                ' Int64ToDouble, and mode 2 handles it as a 16-bit value. Mode 0 keeps the raw
                ' integer.
                Select Case Me.Darstellung
                    Case 1

                        m_Wert = [Global].Int64ToDouble(lAdresse)
                    Case 2
                        'char 16 bit drawen neu
                        Dim tempInt16 As Int16 = Convert.ToInt16(lAdresse)
                        Dim tempint32 As Int32
                        If tempInt16 < 0 Then
                            Dim hexstring As String
                            hexstring = Hex(tempInt16)
                            tempint32 = Val("&HF" & hexstring) - 983040
                        Else
                            tempint32 = tempInt16
                        End If

                        m_Wert = tempint32
                End Select
            End If

            'Single-Darstellung---------------------------------------------------------------------------------
            If Me.PVADResse.BitAnzahl = 32 Then

                ' For 32-bit addresses, mode 0 uses the raw integers as they are. Mode 1 reads the
                ' value as a 32-bit real. Mode 2 reads the value and all four bounds through
                ' DintToUINT32.
                Select Case Me.Darstellung
                    Case 0

                        dblWertMinimumAdresse = Convert.ToDouble(lWertMinimumAdresse)

                        dblWertMaximumAdresse = Convert.ToDouble(lWertMaximumAdresse)

                        dblWertMinimumGW = Convert.ToDouble(lWertMinimumGW)

                        dblWertMaximumGW = Convert.ToDouble(lWertMaximumGW)

                        dblWert = m_Wert
                    Case 1

                        m_Wert = [Global].LesePV32Real(Me.PVADResse)
                        'Kontrolle ob diese Adressen dezimal sind
                        If Me.MinAdresse.BitAnzahl <= 16 Then
                            ' A bound address of 16 bits or fewer is taken as a signed 16-bit
                            ' integer. A wider one is read as a 32-bit real, so the bounds can be
                            ' mixed types.
                            dblWertMinimumAdresse = [Global].Int64ToInt16(lWertMinimumAdresse)
                        Else
                            dblWertMinimumAdresse = [Global].LesePV32Real(Me.MinAdresse)
                        End If
                        If Me.MaxAdresse.BitAnzahl <= 16 Then
                            dblWertMaximumAdresse = [Global].Int64ToInt16(lWertMaximumAdresse)
                        Else
                            dblWertMaximumAdresse = [Global].LesePV32Real(Me.MaxAdresse)
                        End If
                        If Me.MinGWAdresse.BitAnzahl <= 16 Then
                            dblWertMinimumGW = [Global].Int64ToInt16(lWertMinimumGW)
                        Else
                            dblWertMinimumGW = [Global].LesePV32Real(Me.MinGWAdresse)
                        End If
                        If Me.MaxGWAdresse.BitAnzahl <= 16 Then
                            dblWertMaximumGW = [Global].Int64ToInt16(lWertMaximumGW)
                        Else
                            dblWertMaximumGW = [Global].LesePV32Real(Me.MaxGWAdresse)
                        End If
                    Case 2
                        m_Wert = [Global].DintToUINT32(Me.PVADResse)
                        dblWertMinimumAdresse = [Global].DintToUINT32(Me.MinAdresse)
                        dblWertMaximumAdresse = [Global].DintToUINT32(Me.MaxAdresse)
                        dblWertMinimumGW = [Global].DintToUINT32(Me.MinGWAdresse)
                        dblWertMaximumGW = [Global].DintToUINT32(Me.MaxGWAdresse)
                End Select
            End If


#Region "long"

            'LongDarstellung--------------------------------------------------------------------------------
            If Me.PVADResse.BitAnzahl = 64 Then 'Ausnahme

                Select Case Me.Darstellung
                    Case 0
                        m_Wert = Convert.ToDouble(lAdresse)

                    Case 1

                        ' The value is read as a 64-bit double, and the four bound readings are
                        ' reinterpreted through Int64ToDouble.
                        m_Wert = [Global].LesePV64Double(Me.PVADResse)
                        dblWertMinimumAdresse = [Global].Int64ToDouble(lWertMinimumAdresse)
                        dblWertMaximumAdresse = [Global].Int64ToDouble(lWertMaximumAdresse)
                        dblWertMinimumGW = [Global].Int64ToDouble(lWertMinimumGW)
                        dblWertMaximumGW = [Global].Int64ToDouble(lWertMaximumGW)

                    Case 2
                        m_Wert = Convert.ToDouble(lAdresse)


                End Select
            End If
#End Region
            ' dblWert keeps the unscaled reading for m_PVWert. x is a second unscaled copy that
            ' gets clamped to the raw bounds and later serves the limit check when
            ' NebenAdressenBerechnung is set.
            dblWert = m_Wert
            x = m_Wert

            'Anzeigebegrenzung---------------------------------------------------------------------------------

            'maximumadresse beachten
            If Me.MaxAdresse.BitAnzahl > 0 Then
                ' The raw bounds are applied to x before any scaling, with the same Funktion 2
                ' exception as for m_Wert.
                If x > dblWertMaximumAdresse Then
                    If Not Funktion = 2 Then
                        x = dblWertMaximumAdresse
                    End If
                End If
            End If

            'minimumadresse beachten
            If Me.MinAdresse.BitAnzahl > 0 Then
                If x < dblWertMinimumAdresse Then
                    If Not Funktion = 2 Then
                        x = dblWertMinimumAdresse
                    End If
                End If
            End If

            'dezimalfaktor/delta beachten
            If Not Faktor = 0 And Not Faktor = 1 Then
                ' Scaling example: raw 500 with Faktor 0.5 and Offset 10 gives 500 × 0.5 + 10 =
                ' 260. A Faktor of 0 or 1 skips the multiplication.
                m_Wert = m_Wert * Faktor
            End If

            m_Wert = m_Wert + Offset

            'nur für diesen fall soll es so berechnet werden, wie im PV-Handbuch vom 16.10.2007 empfohlen
            If NebenAdressenBerechnung Then
                ' Only the two display bounds are scaled, and without Offset. Example: a raw
                ' maximum of 200 with Faktor 0.5 becomes 100. The limit values are never scaled.
                If Not Faktor = 0 And Not Faktor = 1 Then
                    dblWertMaximumAdresse = dblWertMaximumAdresse * Faktor
                    dblWertMinimumAdresse = dblWertMinimumAdresse * Faktor
                End If

            End If

            'maximumadresse beachten
            If Me.MaxAdresse.BitAnzahl > 0 Then
                ' Continuing the example: 260 is clamped to 100 with NebenAdressenBerechnung set,
                ' or to 200 without it, unless Funktion is 2.
                If m_Wert > dblWertMaximumAdresse Then
                    If Not Funktion = 2 Then
                        m_Wert = dblWertMaximumAdresse
                    End If
                End If
            End If

            'minimumadresse beachten
            If Me.MinAdresse.BitAnzahl > 0 Then
                If m_Wert < dblWertMinimumAdresse Then
                    If Not Funktion = 2 Then
                        m_Wert = dblWertMinimumAdresse
                    End If
                End If
            End If

            'Grenzwertprüfung und Aktionen----------------------------------------------------------------------


            Me.m_MinGWErreicht = False
            ' Both flags are cleared first, so a limit reached earlier does not persist once the
            ' value is back in range.
            Me.m_MaxGWErreicht = False
            ' Bereichsüberschreitung soll in diesem Fall nichts machen,
            ' nämlich nur ausgeben, dass Grenze bereits erreicht, nicht aber zusätzlichen Grenzwert setzen
            Dim vWert As Double = m_Wert
            ' With NebenAdressenBerechnung set, the limits are checked against the clamped raw
            ' value x instead of the scaled value. In the example above that means 200, not 100.
            If Me.NebenAdressenBerechnung Then
                vWert = x
            End If


            ' Funktion 1 skips limit detection entirely, so both flags stay False. When both tests
            ' match, the minimum check runs last and wins.
            If Not Me.Funktion = 1 Then
                'maximumgrenzbereich
                If Me.m_MaxGWAdr.BitAnzahl > 0 And vWert > dblWertMaximumGW Then
                    Me.m_MaxGWErreicht = True
                    Me.m_MinGWErreicht = False
                End If

                'minimumgrenzbereich
                If Me.m_MinGWAdr.BitAnzahl > 0 And vWert < dblWertMinimumGW Then
                    Me.m_MinGWErreicht = True
                    Me.m_MaxGWErreicht = False
                End If
            End If

#Region "aktualisierung"
            'Interne Variablen aktualisieren-------------------------------------------------------------------
            Me.m_PVWert = dblWert
            ' Stores the limit values and display bounds as they were used in this run. MinGW and
            ' MaxGW return these values.
            Me.m_MinGW = dblWertMinimumGW
            Me.m_MaxGW = dblWertMaximumGW
            Me.m_MinWert = dblWertMinimumAdresse
            Me.m_MaxWert = dblWertMaximumAdresse

            ' Recomputes blinking from FüNull for the new limit state; the bit selection works the
            ' same way as in the FüNull setter.
            If m_MaxGWErreicht Then
                iZustandsnummer = 2
            Else
                If m_MinGWErreicht Then
                    iZustandsnummer = 1
                End If
            End If
            If (FüNull And CInt(2 ^ iZustandsnummer)) Then
                BlinkenEinAus(True)
            Else
                BlinkenEinAus(False)
            End If

            'Anzeigeaktualisierung-----------------------------------------------------------------------------

            If (Me.m_Nachkommastellen > 0) Then
                'Anzahl Nachkommastellen größer Null
                ' für den Fall der Darstellung von sehr großen Werten

                If (Me.m_Vorkommastellen < 1) Then
                    ' With no integer digits configured, a fixed-point format is used. For
                    ' example, 3.14159 with 2 decimals gives "3.14", using the culture's
                    ' separator.
                    m_strAnzeige = m_Wert.ToString("F" & m_Nachkommastellen.ToString)
                Else
                    'Runden auf Anzahl der Nachkommastellen
                    m_Wert = System.Math.Round(m_Wert, m_Nachkommastellen)

                    ' Otherwise the rounded value's default string is split at the decimal
                    ' separator. The integer part is zero-padded, and the fraction is padded or
                    ' cut to Nachkommastellen.
                    Dim alleVorkommastellen As String = ""
                    Dim alleNachkommastellen As String = ""

                    'Trennstelle suchen 
                    Dim trennzeichen As String = "*"
                    ' Detects the culture's decimal separator by formatting 1.5. If neither ','
                    ' nor '.' appears, the separator stays "*".
                    If InStr(1.5.ToString, ",") > 0 Then
                        trennzeichen = ","
                    End If
                    If InStr(1.5.ToString, ".") > 0 Then
                        trennzeichen = "."
                    End If

                    ' InStr is 1-based, so the integer part is the first trennstelle - 1
                    ' characters, and the fraction is everything after the separator.
                    Dim trennstelle As Integer = InStr(1, m_Wert.ToString, trennzeichen)

                    'String in vor und nachkommastellen unterteilen
                    If (trennstelle > 0) Then

                        ' A separator in the first position leaves the integer part empty; the
                        ' padding below then fills it with zeros.
                        If trennstelle > 1 Then
                            alleVorkommastellen = VB.Left(m_Wert.ToString, trennstelle - 1)
                        End If

                        ' A separator in the last position leaves the fraction empty, which is
                        ' then filled with zeros.
                        If trennstelle < m_Wert.ToString.Length Then
                            alleNachkommastellen = VB.Right(m_Wert.ToString, m_Wert.ToString.Length - trennstelle)
                        End If
                    Else
                        ' A whole number has no separator. Its whole string becomes the integer
                        ' part, and the fraction becomes all zeros.
                        alleVorkommastellen = m_Wert.ToString
                        alleNachkommastellen = ""
                    End If
                    m_strAnzeige = ""
                    'Angezeigte Zahl zusammensetzen

                    'Vorkommastellen
                    If (alleVorkommastellen.ToString.Length < m_Vorkommastellen) Then
                        ' Example: 3.14159 with 3 integer digits and 2 decimals rounds to 3.14.
                        ' That splits into "3" and "14", and gives "003.14".
                        m_strAnzeige = m_strAnzeige & VorkommaAuffüllen(alleVorkommastellen.ToString, m_Vorkommastellen)
                    Else
                        m_strAnzeige = m_strAnzeige & alleVorkommastellen.ToString
                    End If


                    'Trennzeichen
                    m_strAnzeige = m_strAnzeige & trennzeichen


                    'Nachkommastellen
                    If (alleNachkommastellen.Length < m_Nachkommastellen) Then
                        ' Example: 2.5 with 3 decimals has the fraction "5", which is padded to
                        ' "500", giving "2.500" before integer padding.
                        m_strAnzeige = m_strAnzeige & alleNachkommastellen.PadRight(m_Nachkommastellen, "0"c)
                    Else
                        ' Longer fractions are cut, not rounded again. The earlier Math.Round
                        ' already limited the number of digits.
                        m_strAnzeige = m_strAnzeige & alleNachkommastellen.Substring(0, m_Nachkommastellen)
                    End If

                End If


            Else
                'Anzahl Nachkommastellen ist 0
                'Wert auf Maximalwert kappen

                If PVADResse.BitAnzahl < 33 Then
                    ' With no decimals, the value is first clamped to the range of its integer
                    ' type. That range is chosen by address width, and mode 2 selects the unsigned
                    ' range.
                    If PVADResse.BitAnzahl <= 16 Then
                        If Me.m_Darstellung = 2 Then
                            '0-65535
                            If Me.m_Wert > 65535 Then
                                Me.m_Wert = 65535
                            End If
                            If Me.m_Wert < 0 Then
                                Me.m_Wert = 0
                            End If
                        Else
                            'short
                            If Me.m_Wert > 32767 Then
                                Me.m_Wert = 32767
                            End If
                            If Me.m_Wert < -32768 Then
                                Me.m_Wert = -32768
                            End If
                        End If
                    Else
                        If Me.m_Darstellung = 2 Then
                            '0-4294967295
                            If Me.m_Wert > 4294967295 Then
                                Me.m_Wert = 4294967295
                            End If
                            If Me.m_Wert < 0 Then
                                Me.m_Wert = 0
                            End If
                        Else
                            'int
                            If Me.m_Wert > 2147483647 Then
                                Me.m_Wert = 2147483647
                            End If
                            If Me.m_Wert < -2147483648 Then
                                Me.m_Wert = -2147483648
                            End If
                        End If
                    End If
                Else
                    If Me.m_Darstellung = 2 Then
                        'unsigned long
                        If Me.m_Wert > 1.8446744073709552E+19 Then
                            Me.m_Wert = 1.8446744073709552E+19
                        End If
                        If Me.m_Wert < 0 Then
                            Me.m_Wert = 0
                        End If
                    Else
                        'long
                        If Me.m_Wert > 9223372036854775807 Then
                            Me.m_Wert = 9223372036854775807
                        End If
                        If Me.m_Wert < -9.2233720368547758E+18 Then
                            Me.m_Wert = -9.2233720368547758E+18
                        End If
                    End If
                End If

                ' Convert.ToInt64 rounds halves to the nearest even number. For example, 2.5 gives
                ' "2" and 3.5 gives "4".
                m_strAnzeige = Convert.ToInt64(m_Wert).ToString 'kein CInt, da dies dazu führt, dass Formatierung des szenischen Textes in Anzeigetext entfällt

                ' With at least one integer digit configured, the string is zero-padded to that
                ' width. The sign counts toward the width.
                If m_Vorkommastellen < 1 Then

                Else
                    If m_strAnzeige.Length < Me.m_Vorkommastellen Then
                        m_strAnzeige = VorkommaAuffüllen(m_strAnzeige, m_Vorkommastellen)
                    End If
                End If
            End If

#End Region

            ' Same rule as in the Decimal path: with BinAmLayerAktualisieren set, the text is
            ' updated but not marked as initialized or repainted.
            If BinAmLayerAktualisieren Then Return
            If m_bInitialized = False Then
                m_bInitialized = True
            End If
            m_strAnzeige = m_strAnzeige
            Me.Invalidate()
            bReturnValue = False
        Catch ex As Exception
            ' Any exception ends the update silently. The fields keep whatever values they had
            ' reached at that point.
            Dim strError As String
            strError = ex.ToString
        Finally

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Background erasing is suppressed. OnPaint paints every pixel from the off-screen bitmap, or
    ''' from the parent's background image when the control is transparent.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'wegen Transparenz 

    End Sub

    ''' <summary>
    ''' Releases the window region and the off-screen bitmap at most once for each instance. The
    ''' base Dispose still runs on every call, and any exception is discarded.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Static local held per instance. It guards the cleanup block so that a second Dispose
        ' call does not release the resources again.
        Static bInUse As Boolean
        Dim strError As String
        Try
            If Not bInUse Then
                ' A region handle of zero means no region was created, so there is nothing to
                ' delete.
                If RGN.ToInt32 <> 0 Then
                    ModRegion.DeleteRegion(Me, RGN)
                End If

                ' The Graphics is disposed before its bitmap, and the field is set to Nothing so
                ' OnPaint would create a new one.
                If Not IsNothing(m_bmpOff) Then
                    If Not gOff Is Nothing Then gOff.Dispose()
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing


                End If
                bInUse = True
            End If
            ' Runs whether or not the cleanup block above was skipped.
            MyBase.Dispose(disposing)


            Return
        Catch ex As Exception
            strError = ex.ToString
            strError = strError
            Return
        Finally

        End Try
    End Sub
End Class
