' Implements a switch control that shows one of up to eight states of a process value, either as a
' field text or as a symbol image, with colors per state, fonts per language, optional blinking
' and an optional browser animation per state. Aktualisieren drives it. It reads the value, limit
' and display addresses and clamps the value. On the first call or on any change it updates the
' blink flag, the text and the animation, then requests a repaint. OnPaint builds the background,
' text or symbol, 3D border and status overlays in an offscreen bitmap and copies it to the
' screen, while PaintParent draws the same content into a caller's bitmap at the control's own
' position. Both pick the state through the IndexSetzen overrides, and the mouse handlers track
' the pressed look and raise Click either at once or deferred to Aktualisieren.
Option Explicit On


Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports CALROZO.ModRegion
Imports CALROZO.CFont
Imports CALROZO.ModAPIWrapper
Imports System
Public Class CSchalter

    Inherits CALROZO.CSteuerelement

    ''' <summary>
    ''' Pressed state of the left button, set only for input fields; while it is set, the 3D border
    ''' uses style 0 and the input frame is not drawn.
    ''' </summary>
    Protected bMouseDown As Boolean
    ''' <summary>
    ''' Optional second address; when its BitAnzahl is above 0, its value (clamped to 0..7 in
    ''' Aktualisieren) selects texts, colors, symbols and animations instead of PVWert.
    ''' </summary>
    Private m_PVDarstellung As ModGlobal.PVADR
    ''' <summary>
    ''' Last value read from m_PVDarstellung, already clamped to 0..7; Aktualisieren compares
    ''' against it to detect changes.
    ''' </summary>
    Private m_WertDarstellung As Int16
    Protected m_Blinken As Boolean = False
    ''' <summary>
    ''' Blink phase flipped by BlinkzustandWechseln. True paints the normal colors (background array
    ''' as BackColor); False swaps them and, for symbol switches, chooses the image by whether the
    ''' scaled value is zero.
    ''' </summary>
    Private m_BlinkZustand As Boolean
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Style bits per language slot 0..2 (1 bold, 2 italic, 4 strikeout, 8 underline), used while
    ''' FieldFontEx holds three or fewer entries.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    ''' <summary>
    ''' Eight state rows by three columns; in this class only the upper bound of its first dimension
    ''' is used, to limit the state index when the field text is picked.
    ''' </summary>
    Private m_Texte(7, 2) As String
    ''' <summary>
    ''' Sixteen color slots per array; paint code picks a slot through IndexSetzen, so the same
    ''' state index addresses both color arrays.
    ''' </summary>
    Private m_Hintergründe(15) As System.Drawing.Color
    Private m_Vordergründe(15) As System.Drawing.Color
    Private m_Symbol As Boolean
    ''' <summary>
    ''' One image per state, either a Bitmap or an AlphaImaging.IImage; Nothing or any other type
    ''' draws no symbol.
    ''' </summary>
    Private m_Symbole(7) As Object
    ''' <summary>
    ''' Path per state shown in the animation browser; an empty or Nothing entry removes the browser
    ''' while that state is active.
    ''' </summary>
    Private m_animations(7) As String
    ''' <summary>
    ''' Last limits read in Aktualisieren, kept only so a changed limit triggers a full update.
    ''' </summary>
    Private m_MinWert As Int16
    Private m_MaxWert As Int16
    ''' <summary>
    ''' Offscreen bitmap for OnPaint, reallocated whenever the client size changes and disposed in
    ''' Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    Private m_Kreispunkte As ArrayList
    Private m_InDenHintergrund As Boolean
    ''' <summary>
    ''' Alignment passed unchanged to DrawTextExt and DrawStringWordWrapped.
    ''' </summary>
    Private m_iAusrichtung As Integer = 1
    ''' <summary>
    ''' False until the first Aktualisieren, which then applies the state even if no value changed.
    ''' </summary>
    Public m_bInitialized As Boolean = False
    ''' <summary>
    ''' Cleared by ProcessDownEvent on every press.
    ''' </summary>
    Public Property TouchClicked() As Boolean
        Get
            Return m_touchClicked
        End Get
        Set(ByVal value As Boolean)
            m_touchClicked = value

        End Set
    End Property

    Private m_touchClicked As Boolean = False
    ''' <summary>
    ''' Set by ProcessUpEvent for addresses wider than one bit; Aktualisieren raises the stored
    ''' click once no mouse button is down and clears the flag.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    Private m_mouseEventArgs As System.Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' True while the current state has an animation path; OnPaint then draws only the border and
    ''' input frame, because the browser child covers the content area.
    ''' </summary>
    Private m_animated As Boolean = False

    ''' <summary>
    ''' Browser child created by initAnimationBox; Dispose also accepts a PictureBox in this field.
    ''' </summary>
    Private m_animationBox As System.Windows.Forms.Control = Nothing
    Private m_ABitmap As Bitmap

    ''' <summary>
    ''' The getter resolves the current state's field text in the active language, and symbol
    ''' switches return an empty string. The setter ignores assignments, so the text always comes
    ''' from the field text table.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Dim iFT As Integer
            Dim iIndex As Integer
            Dim sText As String = ""
            ' Mono fragt Text schon im Konstruktor von Control ab, vor den Feldern dieser Klasse.
            If iFeldtexte Is Nothing Then Return sText

            If Not (AlsSymbol) Then
                'Text-Schalter
                iIndex = IndexSetzen(m_Texte, 0)
                iFT = iFeldtexte(iIndex)
                sText = GetFieldtext(iFT, ModGlobal.Projekt.AktuelleSprache + 1)
                Text = sText
            End If
            Return sText
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Public Property PVAdresse_Darstellung() As ModGlobal.PVADR
        Get
            Return m_PVDarstellung
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_PVDarstellung = value
        End Set
    End Property

    Public Overridable ReadOnly Property Blinken() As Boolean
        Get
            Return m_Blinken
        End Get
    End Property

    ''' <summary>
    ''' Stores the blink mask and derives m_Blinken from the bit numbered by the current value. For
    ''' example, PVWert 3 gives mask 8, so FüNull &amp;H0C blinks and &amp;H04 does not. Values of 8
    ''' and up select bits beyond a Byte and never blink.
    ''' </summary>
    Public Overrides Property FüNull() As Byte
        Get
            Return m_FüNull
        End Get
        Set(ByVal Value As Byte)
            m_FüNull = Value
            If FüNull And CLng(Math.Pow(2, PVWert)) Then
                m_Blinken = True
            Else
                m_Blinken = False
            End If
        End Set
    End Property

    Public Property InDenHindergrund() As Boolean
        Get
            Return m_InDenHintergrund
        End Get
        Set(ByVal Value As Boolean)
            m_InDenHintergrund = Value
        End Set
    End Property

    Public Property Symbole() As Object()
        Get
            Return m_Symbole
        End Get
        Set(ByVal Value As Object())
            m_Symbole = Value
        End Set
    End Property

    Public Property Animations() As String()
        Get
            Return m_animations
        End Get
        Set(ByVal Value As String())
            m_animations = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets / sets the array of text fields for this button
    ''' </summary>
    Public Property Feldtexte() As String(,)
        Get
            Return m_Texte
        End Get
        Set(Value As String(,))
            m_Texte = Value
        End Set
    End Property

    Public Property AlsSymbol() As Boolean
        Get
            Return m_Symbol
        End Get
        Set(ByVal Value As Boolean)
            m_Symbol = Value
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

    Public Property Hintergrundfarben() As Color()
        Set(ByVal Value As Color())
            m_Hintergründe = Value
        End Set
        Get
            Return m_Hintergründe
        End Get
    End Property

    Public Property Vordergrundfarben() As Color()
        Set(ByVal Value As Color())
            m_Vordergründe = Value
        End Set
        Get
            Return m_Vordergründe
        End Get
    End Property

    ''' <summary>
    ''' The 3D mode insets text and symbols by 2 pixels per side and adds a border; the setter
    ''' repaints at once.
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Me.Invalidate()
        End Set
        Get
            Return m_3DDarstellung
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes the project-wide language in ModGlobal, so setting it on one switch changes
    ''' the language for every control that reads AktuelleSprache.
    ''' </summary>
    Public Property Sprache() As Integer
        Set(ByVal Value As Integer)
            ModGlobal.Projekt.AktuelleSprache = Value
        End Set
        Get
            Return ModGlobal.Projekt.AktuelleSprache
        End Get
    End Property
    Public Property Schriftgrößen() As Integer()
        Set(ByVal Value As Integer())
            m_Schriftgrößen = Value
        End Set
        Get
            Return m_Schriftgrößen
        End Get
    End Property
    Public Property Schriftarten() As String()
        Set(ByVal Value As String())
            m_Schriftarten = Value
            Invalidate()
        End Set
        Get
            Return m_Schriftarten
        End Get
    End Property

    Public Property Ausrichtung() As Integer
        Set(ByVal Value As Integer)
            m_iAusrichtung = Value
        End Set
        Get
            Return m_iAusrichtung
        End Get
    End Property

    ''' <summary>
    ''' This overload ignores InitValue and skips the blink reset and the Transparent default that
    ''' the parameterless constructor applies.
    ''' </summary>
    Public Sub New(ByVal InitValue As Decimal)

        MyBase.New()

    End Sub

    Public Sub New()

        MyBase.New()

        ' m_Blinken is False at this point, so BlinkenEinAus forces m_BlinkZustand to True and the
        ' control starts in its normal colors.
        BlinkenEinAus(m_Blinken)
        MyBase.Transparent = False
    End Sub

    ''' <summary>
    ''' Flips the blink phase and repaints; calling it repeatedly alternates between the normal and
    ''' the swapped colors.
    ''' </summary>
    Public Overridable Sub BlinkzustandWechseln()
        m_BlinkZustand = Not m_BlinkZustand
        Invalidate()
    End Sub

    ''' <summary>
    ''' Turning blinking off also leaves the phase at True, so a stopped switch never stays in
    ''' swapped colors. Turning it on only sets the flag and leaves the phase to
    ''' BlinkzustandWechseln.
    ''' </summary>
    Protected Overridable Sub BlinkenEinAus(ByVal EinAus As Boolean)

        If Not EinAus Then
            m_Blinken = False
            If m_BlinkZustand = False Then BlinkzustandWechseln()
        Else
            m_Blinken = True
        End If
    End Sub

    ''' <summary>
    ''' Uses FieldFontEx, indexed directly by the language, when it has more than three entries.
    ''' Otherwise it reads the three-slot m_Schriftarten with the language capped at 2, so language
    ''' 4 uses slot 2.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Dim i As Integer
            Dim useExtended As Boolean = False
            Dim name As String = ""
            If (Me.FieldFontEx Is Nothing) Then
                useExtended = False
            Else
                If (Me.FieldFontEx.Length > 3) Then useExtended = True
            End If

            If Not (useExtended) Then
                i = ModGlobal.Projekt.AktuelleSprache
                If i > 2 Then i = 2
                name = m_Schriftarten(i)
            Else
                name = CStr(glbFieldFontList(Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).FontNR))
            End If
            Return name
        End Get
    End Property
    ''' <summary>
    ''' Same source selection as GetFontName, returning the raw style bits instead of a name.
    ''' </summary>
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim i As Integer
            Dim useExtended As Boolean = False

            If (Me.FieldFontEx Is Nothing) Then
                useExtended = False
            Else
                If (Me.FieldFontEx.Length > 3) Then useExtended = True
            End If

            If Not (useExtended) Then
                i = ModGlobal.Projekt.AktuelleSprache
                If i > 2 Then i = 2
                GetFontStyleInteger = m_TextParameter(i)
            Else
                Return Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same source selection as GetFontName, then turns the style bits into a FontStyle. For
    ''' example, bits 5 give Bold Or Strikeout and bits 0 give Regular.
    ''' </summary>
    Public ReadOnly Property GetFontStyle() As System.Drawing.FontStyle
        Get
            Dim ebene As Integer
            Dim useExtended As Boolean = False
            Dim fontParam As Integer
            If (Me.FieldFontEx Is Nothing) Then
                useExtended = False
            Else
                If (Me.FieldFontEx.Length > 3) Then useExtended = True
            End If

            If Not (useExtended) Then
                ebene = ModGlobal.Projekt.AktuelleSprache
                If ebene > 2 Then ebene = 2
                fontParam = m_TextParameter(ebene)
            Else
                fontParam = Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).FontParameter
            End If
            Dim stilBit As Integer, sfs As System.Drawing.FontStyle
            Dim iP As Integer = fontParam
            stilBit = iP And &H1
            If stilBit Then sfs = FontStyle.Bold
            stilBit = iP And &H2
            If stilBit Then sfs = sfs Or FontStyle.Italic
            stilBit = iP And &H4
            If stilBit Then sfs = sfs Or FontStyle.Strikeout
            stilBit = iP And &H8
            If stilBit Then sfs = sfs Or FontStyle.Underline
            Return sfs
        End Get
    End Property

    ''' <summary>
    ''' Same source selection as GetFontName, returning the size from FieldFontEx or from the capped
    ''' m_Schriftgrößen slot.
    ''' </summary>
    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim ebene As Integer
            Dim useExtended As Boolean = False

            If (Me.FieldFontEx Is Nothing) Then
                useExtended = False
            Else
                If (Me.FieldFontEx.Length > 3) Then useExtended = True
            End If

            If Not (useExtended) Then
                ebene = ModGlobal.Projekt.AktuelleSprache
                If ebene > 2 Then ebene = 2
                Return m_Schriftgrößen(ebene)
            Else
                Return Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).Fontsize
            End If

        End Get
    End Property


    ''' <summary>
    ''' Fallback when HoleSchriftart returns Nothing. It always uses Microsoft Sans Serif with the
    ''' style bits and size of the capped language slot and ignores FieldFontEx. The caller owns and
    ''' disposes the returned font.
    ''' </summary>
    Public Function HoleErsatzSchriftart() As Font
        Dim FontName As String = "Microsoft Sans Serif"
        Dim ebene As Integer
        Dim FontStyle As System.Drawing.FontStyle
        Dim stilBit As Integer
        ebene = ModGlobal.Projekt.AktuelleSprache
        If ebene > 2 Then ebene = 2
        stilBit = Me.m_TextParameter(ebene) And &H1
        If stilBit Then FontStyle = System.Drawing.FontStyle.Bold
        stilBit = Me.m_TextParameter(ebene) And &H2
        If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Italic
        stilBit = Me.m_TextParameter(ebene) And &H4
        If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Strikeout
        stilBit = Me.m_TextParameter(ebene) And &H8
        If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Underline
        Return New Font(FontName, m_Schriftgrößen(ebene), FontStyle)
    End Function

    ''' <summary>
    ''' Builds the Font for the active language from FieldFontEx or from the three-slot arrays, with
    ''' the same selection rule as GetFontName. Any exception, for example an index beyond
    ''' FieldFontEx or a non-positive size, returns Nothing so callers fall back to
    ''' HoleErsatzSchriftart.
    ''' </summary>
    Public Function HoleSchriftart() As Font
        Dim FontName As String
        Dim FontStyle As System.Drawing.FontStyle, stilBit As Integer
        Dim ebene As Integer
        Dim useExtended As Boolean = False

        Try

            FontName = ""

            If (Me.FieldFontEx Is Nothing) Then
                useExtended = False
            Else
                If (Me.FieldFontEx.Length > 3) Then useExtended = True
            End If

            If Not (useExtended) Then
                'not extended
                ebene = ModGlobal.Projekt.AktuelleSprache
                If ebene > 2 Then ebene = 2

                FontName = m_Schriftarten(ebene)

                stilBit = m_TextParameter(ebene) And &H1
                If stilBit Then FontStyle = System.Drawing.FontStyle.Bold
                stilBit = m_TextParameter(ebene) And &H2
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Italic
                stilBit = m_TextParameter(ebene) And &H4
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Strikeout
                stilBit = m_TextParameter(ebene) And &H8
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Underline

                Return New Font(FontName, m_Schriftgrößen(ebene), FontStyle)
            Else
                Dim iP As Integer
                FontName = CStr(glbFieldFontList(Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).FontNR))

                iP = Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).FontParameter

                stilBit = iP And &H1
                If stilBit Then FontStyle = System.Drawing.FontStyle.Bold
                stilBit = iP And &H2
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Italic
                stilBit = iP And &H4
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Strikeout
                stilBit = iP And &H8
                If stilBit Then FontStyle = FontStyle Or System.Drawing.FontStyle.Underline

                Return New Font(FontName, Me.FieldFontEx(ModGlobal.Projekt.AktuelleSprache).Fontsize, FontStyle)
            End If


        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Draws the switch into a bitmap in its parent's coordinates, so every shape is offset by Left
    ''' and Top. Rounded switches draw nothing here. Exceptions are swallowed, and the Graphics
    ''' created on the bitmap is disposed in Finally.
    ''' </summary>
    Overridable Sub PaintParent(ByRef m_Bitmap As Bitmap)

        Dim gr As Graphics = Nothing
        Try
            If Me.Rounded > 0 Then Exit Sub

            ' Refreshes the value first so colors, text and symbol match the current state before
            ' anything is drawn.
            Aktualisieren()


            Dim Schrift As Font


            gr = System.Drawing.Graphics.FromImage(m_Bitmap)
            Dim ir As Integer = [Global].IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, CByte(PVADResse.Offset))
            If ir < 0 Then
                ir = 1
            End If

            'Farben bestimmen
            Dim fc As Color
            ' With m_BlinkZustand True the background array gives BackColor and the foreground
            ' array the text color; in the other phase the two roles swap.
            If m_BlinkZustand Then
                BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
                fc = Vordergrundfarben(IndexSetzen(m_Vordergründe))
                ForeColor = fc
            Else
                BackColor = Vordergrundfarben(IndexSetzen(m_Vordergründe))
                fc = Hintergrundfarben(IndexSetzen(m_Hintergründe))
                ForeColor = fc
            End If

            If MyBase.Transparent Then
                'dann gibt es keinen Hintergrund
            Else
                ' Effect 0 gets BackColor for both colors, giving a single-color fill; any other
                ' effect receives BackColor and ForeColor.
                If MyBase.Effects = 0 Then
                    DrawEffect(gr, CType(MyBase.Effects, ModRegion.FieldEffect), Left, Top, MyBase.Width, MyBase.Height, BackColor, BackColor)
                Else
                    DrawEffect(gr, CType(MyBase.Effects, ModRegion.FieldEffect), Left, Top, MyBase.Width, MyBase.Height, BackColor, ForeColor)
                End If
            End If

            If Not m_Symbol Then
                ' On transparent text switches this path draws no text at all.
                If Not MyBase.Transparent Then

                    Dim sText As String = ""
                    Dim iIndex As Integer
                    Dim iFT As Integer

                    'Text-Schalter
                    iIndex = IndexSetzen(m_Texte, 0)
                    iFT = iFeldtexte(iIndex)
                    sText = GetFieldtext(iFT, ModGlobal.Projekt.AktuelleSprache + 1)

                    Dim tLeft As Integer
                    Dim tTop As Integer
                    Dim tWidth As Integer
                    Dim tHeight As Integer

                    ' In 3D mode the text box is inset 2 pixels per side: a 100 by 30 control gets
                    ' a 96 by 26 box at (2, 2), which is then shifted by Left and Top.
                    If m_3DDarstellung Then
                        tLeft = 2
                        tTop = 2
                        tWidth = Width - 4
                        tHeight = Height - 4
                    Else
                        tLeft = 0
                        tTop = 0
                        tWidth = Width
                        tHeight = Height
                    End If
                    tLeft += Left
                    tTop += Top

                    ' TextWinkel is multiplied by 90 for the angle, so 1 draws at 90 degrees;
                    ' DrawTextExt also needs a device handle, taken here from fr.
                    If MyBase.TextWinkel > 0 Then
                        Dim mHDC As IntPtr = IntPtr.Zero
                        mHDC = GetHwnd(fr)

                        CFont.DrawTextExt(gr, mHDC, sText, Me.GetFontName, Me.GetFontSize, GetFontStyle, Me.GetForeColor, MyBase.TextWinkel * 90, tLeft, tTop, tWidth, tHeight, m_iAusrichtung)
                    Else
                        ' A font that could not be built is replaced by the fallback; either one
                        ' is disposed after drawing.
                        Schrift = Me.HoleSchriftart
                        If Schrift Is Nothing Then Schrift = Me.HoleErsatzSchriftart
                        DrawStringWordWrapped(gr, sText, tLeft, tTop, tWidth, tHeight, fc, Schrift, m_iAusrichtung)
                        Schrift.Dispose()
                    End If

                End If
            Else

                Dim iSymb As Integer

                'Jetzt lediglich das Symbol anzeigen
                If Not m_BlinkZustand Then
                    ' In the swapped phase the state index is replaced by a zero test on the
                    ' scaled value (display value or PVWert, times Faktor plus Offset). A result
                    ' of zero picks symbol 1 and anything else picks symbol 0; for example, PVWert
                    ' 0, factor 1 and offset 0 give symbol 1.
                    iSymb = IndexSetzen(m_Symbole)
                    Dim dydata As Decimal
                    If m_PVDarstellung.BitAnzahl > 0 Then
                        dydata = CSng(m_WertDarstellung * Faktor() + Offset())
                    Else
                        dydata = CSng(PVWert() * Faktor() + Offset())
                    End If
                    If dydata = 0 Then
                        iSymb = 1
                    Else
                        iSymb = 0
                    End If
                Else
                    'Blinkzustand
                    iSymb = IndexSetzen(m_Symbole)
                End If

                If Not m_Symbole(iSymb) Is Nothing Then
                    Dim iHalbeLinieDicke As Integer = 0
                    ' The 3D mode shrinks the image rectangle by 2 pixels per side to leave room
                    ' for the border.
                    If m_3DDarstellung Then
                        iHalbeLinieDicke = 2
                    End If
                    If TypeOf m_Symbole(iSymb) Is System.Drawing.Bitmap Then

                        Dim Att As ImageAttributes = New ImageAttributes
                        Dim Grafik As Bitmap = CType(m_Symbole(iSymb), Bitmap)
                        ' On a transparent switch, an image with an alpha channel is not drawn by
                        ' this path.
                        If MyBase.Transparent = False OrElse [Global].BitmapHasAlpha(Grafik) = False Then
                            gr.DrawImage(Grafik, New Rectangle(Left + iHalbeLinieDicke, Top + iHalbeLinieDicke, Width - (2 * iHalbeLinieDicke), Height - (2 * iHalbeLinieDicke)), _
                                        0, 0, Grafik.Width, Grafik.Height, GraphicsUnit.Pixel, Att)
                        End If
                        Att.Dispose()
                        Grafik = Nothing
                    Else
                        If TypeOf m_Symbole(iSymb) Is AlphaImaging.IImage Then
                            ' IImage draws through a raw device context, which must be released
                            ' before gr is used again or disposed.
                            Dim hdc As IntPtr = gr.GetHdc
                            Dim posX1 As Integer = Left + iHalbeLinieDicke
                            Dim posY1 As Integer = Top + iHalbeLinieDicke
                            Dim posX2 As Integer = (posX1 + Width) - iHalbeLinieDicke
                            Dim posY2 As Integer = (posY1 + Height) - iHalbeLinieDicke
                            Dim targetArea As New System.Drawing.Rectangle(Left + iHalbeLinieDicke, Top + iHalbeLinieDicke, (Left + Width) - iHalbeLinieDicke, (Top + Height) - iHalbeLinieDicke)
                            Dim _image As AlphaImaging.IImage = DirectCast(m_Symbole(iSymb), AlphaImaging.IImage)
                            If MyBase.Transparent = False OrElse AlphaImaging.ImageHasAlpha(_image) = False Then
                                _image.Draw(hdc, targetArea, IntPtr.Zero)
                            End If
                            gr.ReleaseHdc(hdc)
                            _image = Nothing
                        End If
                    End If
                End If

            End If

            ' Input fields get border style 1 and all other switches style 0.
            If m_3DDarstellung Then
                If Eingabefeld Then
                    ModRegion.Draw3DBorder(gr, Left, Top, Width, Height, 1)
                Else
                    ModRegion.Draw3DBorder(gr, Left, Top, Width, Height, 0)
                End If
            End If

        Catch ex As Exception

        Finally
            If gr IsNot Nothing Then gr.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Left empty so no background erase happens before OnPaint; the non-animated path covers the
    ''' whole client area with m_bmpOff.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' When an animation is shown, only the border, input frame and transparent background are
    ''' handled, because the browser child covers the content. Otherwise everything is built in
    ''' m_bmpOff and copied to the screen with one DrawImage.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim clientRepaint As Boolean = False

        ' Static locals in an instance method are kept per control. cw and db hold the last
        ' painted position, so a move is detected and the transparent background is fetched again.
        Static cw As Integer = Me.Left
        Static db As Integer = Me.Top
        ' Counts SendToBack calls made for InDenHindergrund; the count stops at 10.
        Static dh As Integer


        If cw <> Me.Left Then
            cw = Me.Left
            clientRepaint = True
        End If
        If db <> Me.Top Then
            db = Me.Top
            clientRepaint = True
        End If


        If m_animated Then
            If m_3DDarstellung Then
                If Me.Eingabefeld And Not bMouseDown Then
                    ModRegion.Draw3DBorder(Me, e.Graphics, 1)
                Else
                    ModRegion.Draw3DBorder(Me, e.Graphics, 0)
                End If
            End If
            ' The input frame is hidden while the switch is pressed, so a press visibly changes
            ' the field.
            If Me.IsCurrentInputField() AndAlso Not bMouseDown Then
                DrawInputFrame(e.Graphics, Me.Width, Me.Height)
            End If

            If Transparent Then
                If clientRepaint Then
                    Me.Hintergrundbild = ModGlobal.fr.GetTransparentBackground4Control(Me)
                End If
            End If

        Else
            Dim iVC As Integer
            Dim iSymb As Integer
            Dim yData As Decimal
            Dim gr As Graphics = Nothing
            Try
                'Keine unnötige Verarbeitung durchführen
                If ModGlobal.Clear_Active Then Exit Sub

                If Not ModGlobal.m_Aktualisieren Then
                    Exit Sub
                End If

                ' The offscreen bitmap follows the client size. A size change creates a new bitmap
                ' and sets clientRepaint, so a transparent switch also reloads its background.
                If m_bmpOff Is Nothing Then
                    m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                Else
                    If Not (m_bmpOff.Width = Me.ClientSize.Width) Or Not (m_bmpOff.Height = Me.ClientSize.Height) Then
                        m_bmpOff.Dispose()
                        m_bmpOff = Nothing
                        Try
                            m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        Catch ex As Exception
                            gr = e.Graphics
                        End Try

                        clientRepaint = True
                    End If
                End If


                If Transparent Then
                    If clientRepaint Then
                        Me.Hintergrundbild = ModGlobal.fr.GetTransparentBackground4Control(Me)
                    End If
                End If

                gr = Graphics.FromImage(m_bmpOff)
                ' One state index serves both color arrays.
                iVC = IndexSetzen(m_Vordergründe)

                'Farben bestimmen
                If m_BlinkZustand Then
                    BackColor = Hintergrundfarben(iVC)
                    ForeColor = Vordergrundfarben(iVC)
                Else
                    BackColor = Vordergrundfarben(iVC)
                    ForeColor = Hintergrundfarben(iVC)
                End If


                ' The source rectangle is in parent coordinates (Left, Top), so the matching part
                ' of the parent's background image fills the client area.
                If Transparent AndAlso (Me.Hintergrundbild IsNot Nothing) Then
                    gr.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
                Else
                    ModRegion.DrawEffect(Me, gr)
                End If

                ' Text switches get the 3D border before the text is drawn, while symbol switches
                ' get it after the image.
                If m_3DDarstellung And Not m_Symbol Then
                    If Me.Eingabefeld And Not bMouseDown Then
                        ModRegion.Draw3DBorder(Me, gr, 1)
                    Else
                        ModRegion.Draw3DBorder(Me, gr, 0)
                    End If
                End If

                'Ist es ein Grafik-Schalter?
                If Not m_Symbol Then

                    Dim sText As String = ""
                    Dim iIndex As Integer
                    Dim iFT As Integer

                    'Text-Schalter
                    iIndex = IndexSetzen(m_Texte, 0)
                    iFT = iFeldtexte(iIndex)
                    sText = GetFieldtext(iFT, ModGlobal.Projekt.AktuelleSprache + 1)
                    Text = sText
                    ' An empty text copies only the background and returns. The inactive, invalid,
                    ' input-frame and group overlays and the SendToBack step are not applied in
                    ' that case.
                    If Len(sText) = 0 Then

                        e.Graphics.DrawImage(m_bmpOff, 0, 0)
                        Exit Sub
                    End If

                    Dim iLeft As Integer
                    Dim iTop As Integer
                    Dim iWidth As Integer
                    Dim iHeight As Integer

                    ' Same 2-pixel inset as in PaintParent, but in client coordinates.
                    If m_3DDarstellung Then
                        iLeft = 2
                        iTop = 2
                        iWidth = Width - 4
                        iHeight = Height - 4
                    Else
                        iLeft = 0
                        iTop = 0
                        iWidth = Width
                        iHeight = Height
                    End If

                    '19.01.2011
                    If MyBase.TextWinkel > 0 Then
                        'Zeichenwinkel
                        If MyBase.StatusAdresse.BitAnzahl > 0 Then DrawInactive(gr)
                        If ValueIsInvalid() Then
                            DrawInvalidOnlineValue(gr, Width, Height, ForeColor)
                        End If
                        If Me.IsCurrentInputField() AndAlso Not bMouseDown Then
                            DrawInputFrame(gr, Me.Width, Me.Height)
                        End If
                        ' In the angled branch the group overlays are gated by
                        ' FieldgroupableBlocked, and the inactive shade depends only on
                        ' StatusAdresse. The horizontal branch gates the overlays by Feldtyp and
                        ' also shades on Status.Inactive.
                        If ModGlobal.glb_GroupEditMode AndAlso Eingabefeld Then
                            If Not Me.GroupMode_Choosen Then
                                Me.DrawGrouped(gr, 0)
                            Else
                                Me.DrawGrouped(gr, 2)
                            End If
                        End If
                        If Not MyBase.FieldgroupableBlocked Then
                            If Not ModGlobal.glb_GroupEditMode AndAlso GroupMode_Choosen Then
                                DrawGrouped(gr, 1)
                            End If
                            If Me.GroupMode_Rectangle Then
                                DrawGrouped(gr, 1)
                            End If
                        End If

                        e.Graphics.DrawImage(m_bmpOff, 0, 0)
                        Dim mHDC As IntPtr = IntPtr.Zero
                        ' DrawTextExt gets this control's handle here, whereas PaintParent passes
                        ' the handle of fr.
                        mHDC = GetHwnd(Me)
                        CFont.DrawTextExt(gr, mHDC, sText, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, MyBase.TextWinkel * 90, iLeft, iTop, iWidth, iHeight, m_iAusrichtung)
                    Else

                        '14.02.2014 DrawStringWordWrapped(vormals Autozeilenumbruch)
                        Dim fo As System.Drawing.Font = Me.HoleSchriftart
                        If fo Is Nothing Then
                            fo = Me.HoleErsatzSchriftart
                        End If
                        ModGlobal.DrawStringWordWrapped(gr, sText, iLeft, iTop, iWidth, iHeight, ForeColor, fo, m_iAusrichtung)

                        If Not fo Is Nothing Then fo.Dispose()

                        If (StatusAdresse.BitAnzahl > 0 OrElse Status.Inactive) Then   'Deaktivierung zeichnen
                            DrawInactive(gr)
                        End If
                        If ValueIsInvalid() Then
                            DrawInvalidOnlineValue(gr, Width, Height, ForeColor)
                        End If
                        If Me.IsCurrentInputField() AndAlso Not bMouseDown Then
                            DrawInputFrame(gr, Me.Width, Me.Height)
                        End If

                        'Selektierter Zustand :: Gruppenmodus
                        If Me.Feldtyp = 1 Or Me.Feldtyp = 2 Then
                            ' DrawGrouped mode 0 marks an input field in group edit mode that is
                            ' not chosen, and mode 2 a chosen one. Mode 1 marks a chosen field
                            ' outside edit mode or one flagged by GroupMode_Rectangle. These
                            ' overlays are drawn only for Feldtyp 1 or 2.
                            If ModGlobal.glb_GroupEditMode AndAlso Eingabefeld Then
                                If Not Me.GroupMode_Choosen Then
                                    Me.DrawGrouped(gr, 0)
                                Else
                                    Me.DrawGrouped(gr, 2)
                                End If
                            End If

                            If Not ModGlobal.glb_GroupEditMode AndAlso GroupMode_Choosen Then
                                DrawGrouped(gr, 1)
                            End If
                            If Me.GroupMode_Rectangle Then
                                DrawGrouped(gr, 1)
                            End If
                        End If

                        'Paint final bitmap
                        e.Graphics.DrawImage(m_bmpOff, 0, 0)

                    End If

                    'Soll im Hintergrund angezeigt werden
                    If InDenHindergrund Then
                        ' SendToBack is repeated on at most ten paints per control.
                        If dh < 10 Then
                            Me.SendToBack()
                            dh += 1
                        End If
                    End If

                    Exit Sub
                End If


                'Jetzt lediglich das Symbol anzeigen
                If Not m_BlinkZustand Then
                    ' Symbol choice matches PaintParent: the state index in the normal phase, and
                    ' the zero test on the scaled value in the swapped phase.
                    iSymb = IndexSetzen(m_Symbole)

                    If m_PVDarstellung.BitAnzahl > 0 Then
                        yData = CSng(m_WertDarstellung * Faktor() + Offset())
                    Else
                        yData = CSng(PVWert() * Faktor() + Offset())
                    End If

                    If yData = 0 Then
                        iSymb = 1
                    Else
                        iSymb = 0
                    End If
                Else
                    'Blinkzustand
                    iSymb = IndexSetzen(m_Symbole)
                End If


                If Not m_Symbole(iSymb) Is Nothing Then
                    Dim iHalbeLinieDicke As Integer
                    iHalbeLinieDicke = 0

                    If m_3DDarstellung Then
                        iHalbeLinieDicke = 2
                    End If

                    'Grafik anzeigen
                    If TypeOf m_Symbole(iSymb) Is System.Drawing.Bitmap Then
                        Dim Att As ImageAttributes = New ImageAttributes
                        Dim Grafik As Bitmap = CType(m_Symbole(iSymb), Bitmap)
                        ' Unlike PaintParent, this path draws the image even on transparent
                        ' switches with an alpha channel, and the rectangle is in client
                        ' coordinates.
                        gr.DrawImage(Grafik, New Rectangle(iHalbeLinieDicke, iHalbeLinieDicke, Width - 2 * iHalbeLinieDicke, Height - 2 * iHalbeLinieDicke), _
                                     0, 0, Grafik.Width, Grafik.Height, GraphicsUnit.Pixel, Att)
                        Grafik = Nothing
                    Else
                        If TypeOf m_Symbole(iSymb) Is AlphaImaging.IImage Then
                            Dim dc As IntPtr = gr.GetHdc()

                            Dim targetArea As New System.Drawing.Rectangle(iHalbeLinieDicke, iHalbeLinieDicke, Width - iHalbeLinieDicke, Height - iHalbeLinieDicke)
                            Dim _image As AlphaImaging.IImage = DirectCast(m_Symbole(iSymb), AlphaImaging.IImage)
                            _image.Draw(dc, targetArea, IntPtr.Zero)
                            gr.ReleaseHdc(dc)
                        End If
                    End If

                End If

                If m_3DDarstellung Then
                    If Eingabefeld And Not bMouseDown Then
                        ModRegion.Draw3DBorder(Me, gr, 1)
                    Else
                        ModRegion.Draw3DBorder(Me, gr, 0)
                    End If
                End If

                'Deaktivierung zeichnen
                If (StatusAdresse.BitAnzahl > 0 OrElse Status.Inactive) Then
                    DrawInactive(gr)
                End If
                If ValueIsInvalid() Then
                    DrawInvalidOnlineValue(gr, Width, Height, ForeColor)
                End If
                If Me.IsCurrentInputField() AndAlso Not bMouseDown Then
                    DrawInputFrame(gr, Me.Width, Me.Height)
                End If

                'Selektierter Zustand :: Gruppenmodus
                If Me.Feldtyp = 1 OrElse Me.Feldtyp = 2 Then
                    If ModGlobal.glb_GroupEditMode AndAlso Eingabefeld Then
                        If Not Me.GroupMode_Choosen Then
                            Me.DrawGrouped(gr, 0)
                        Else
                            Me.DrawGrouped(gr, 2)
                        End If
                    End If
                    If Not ModGlobal.glb_GroupEditMode AndAlso GroupMode_Choosen Then
                        DrawGrouped(gr, 1)
                    End If
                    If Me.GroupMode_Rectangle Then
                        DrawGrouped(gr, 1)
                    End If
                End If

                'Paint final bitmap
                e.Graphics.DrawImage(m_bmpOff, 0, 0)

            Catch ex As Exception

            Finally
                ' e.Graphics belongs to the paint caller and is never disposed here; only a
                ' Graphics created by this method is disposed.
                If gr IsNot Nothing AndAlso gr IsNot e.Graphics Then gr.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' If a touch already handled this press, the flag is cleared and ProcessDownEvent is skipped
    ''' so the press is not processed twice. For input fields, a left press sets the pressed look in
    ''' either case.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If TouchDownHandled = False Then
            If (e.Button = Windows.Forms.MouseButtons.Left) Then ProcessDownEvent(e)
        Else
            TouchDownHandled = False
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            'Wenn es nicht geht, brauchen wir auch nichts weiter machen
            If Eingabefeld = False Then Exit Sub
            bMouseDown = True
            Invalidate()
        End If


    End Sub

    ''' <summary>
    ''' This handler raises no click. Within this class, clicks are raised by ProcessUpEvent or
    ''' later by Aktualisieren.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Eingabefeld Then
                bMouseDown = False
                Invalidate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets TouchClicked on each press and shows the pressed look for input fields.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseDownStatus()
        m_touchClicked = False
        If Eingabefeld Then
            bMouseDown = True
            Me.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' A click counts only when the release point lies inside the control (0 ≤ X &lt; Width, 0 ≤ Y
    ''' &lt; Height) and the control is enabled. For example, releasing at X = Width after dragging
    ''' off the right edge raises nothing.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        If Eingabefeld Then

            bMouseDown = False
            Invalidate()

            If (e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Me.Width AndAlso e.Y < Me.Height AndAlso Me.IsEnabled) Then
                ' Addresses wider than one bit store the click, which Aktualisieren raises once
                ' all buttons are up; a single-bit address raises it at once. Both paths call
                ' MyBase.OnClick, which bypasses this class's BeendenFlag check.
                If Me.PVADResse.BitAnzahl > 1 Then
                    Me.m_mouseEventArgs = New System.Windows.Forms.MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                    Me.m_callOnClick = True
                Else
                    MyBase.OnClick(e)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Static m_disposed is kept per control and makes the resource cleanup run once, even when
    ''' Dispose is called repeatedly. The base Dispose still runs on every call, and exceptions are
    ''' swallowed.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Static m_disposed As Boolean

        Try
            Try
                If Not m_disposed Then

                    ' A nonzero region handle is handed back to ModRegion before the control goes
                    ' away.
                    If Me.RGN.ToInt32() <> 0 Then
                        ModRegion.DeleteRegion(Me, Me.RGN)
                    End If

                    If (Me.Hintergrundbild IsNot Nothing) Then Me.Hintergrundbild.Dispose() : Me.Hintergrundbild = Nothing

                    ' Symbol images are released by clearing the array references; they are not
                    ' disposed here.
                    For i As Integer = 0 To 7
                        If Not Symbole(i) Is Nothing Then
                            If TypeOf Symbole(i) Is System.Drawing.Bitmap Then
                                Symbole(i) = Nothing
                            ElseIf TypeOf Symbole(i) Is AlphaImaging.IImage Then
                                Symbole(i) = Nothing
                            End If
                        End If
                    Next

                    ' A PictureBox stored here is hidden and has its image detached before it is
                    ' disposed below.
                    If TypeOf Me.m_animationBox Is PictureBox Then
                        With CType(Me.m_animationBox, PictureBox)
                            .Visible = False
                            .Image = Nothing
                        End With
                    End If

                    If Not Me.m_ABitmap Is Nothing Then m_ABitmap.Dispose()

                    If Not Me.m_animationBox Is Nothing Then m_animationBox.Dispose()

                    If Not IsNothing(m_bmpOff) Then
                        m_bmpOff.Dispose()
                        m_bmpOff = Nothing
                    End If

                    m_disposed = True

                End If

                MyBase.Dispose(disposing)

            Catch ex As Exception
                Dim m As String = ex.ToString
                m = m
            End Try

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Clicks that arrive while BeendenFlag is set are dropped before the base class sees them.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If ModGlobal.BeendenFlag Then Exit Sub
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Creates the browser child over the content area, inset 2 pixels in 3D mode and anchored on
    ''' all sides so it follows later resizes. Failures are swallowed.
    ''' </summary>
    Private Sub initAnimationBox()
        ' These locals shadow the control's own Left, Top, Width and Height, so the control's
        ' values are read through Me.
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer

        Try
            If Me.Darstellung_3D Then
                Left = 2
                Top = 2
                Width = Me.Width - 4
                Height = Me.Height - 4
            Else
                Left = 0
                Top = 0
                Width = Me.Width
                Height = Me.Height
            End If

            Me.m_animationBox = New System.Windows.Forms.WebBrowser
            With CType(Me.m_animationBox, WebBrowser)
                .Left = Left
                .Top = Top
                .Width = Width
                .Height = Height
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
            End With

            Me.Controls.Add(Me.m_animationBox)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the file as an image scaled to a box inside a generated HTML page. System.Uri requires
    ''' an absolute path or URI; a relative one throws, the error is ignored and the previous
    ''' content stays.
    ''' </summary>
    Private Sub SetAnimation(ByVal animationPath As String)
        Try
            If (animationPath IsNot Nothing) AndAlso (animationPath <> String.Empty) Then
                If (m_animationBox IsNot Nothing) AndAlso (TypeOf m_animationBox Is System.Windows.Forms.WebBrowser) Then
                    With CType(m_animationBox, WebBrowser)
                        .DocumentText = "<html> <div style='height:90%; width:90%'> <img src='" & (New System.Uri(animationPath)).ToString() & "' alt='nee' style='width:100%; height:100%' /> </div> </html>"
                    End With
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private pr_Offset_Array As Integer = 0

    ''' <summary>
    ''' Negative values are stored as 0.
    ''' </summary>
    Public Property ArrayItem() As Integer
        Get
            Return Me.pr_Offset_Array
        End Get
        Set(value As Integer)
            If value < 0 Then value = 0
            Me.pr_Offset_Array = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the value, limit and display addresses on every call, but applies the state (blink,
    ''' text, animation and repaint) only on the first call or when one of them changed. Values that
    ''' do not fit Int16 make CShort throw, and the outer Catch then skips the whole update.
    ''' </summary>
    Public Overrides Sub Aktualisieren()

        Dim bInvalidate As Boolean
        Dim wert As Short
        Dim maxwert As Short
        Dim minwert As Short
        Dim [iF] As Integer
        Dim iBit As Short
        Dim ltemp As Int16

        Dim iFT As Integer
        Dim iIndex As Integer

        Try
            ' A change in the invalid state repaints even when the value itself stays the same.
            If ValueIsInvalid_Changed Then Me.Invalidate()

            ' The deferred click from ProcessUpEvent fires only when no mouse button is pressed.
            ' During a layer update the whole method returns here, and the click waits for a later
            ' call.
            If m_callOnClick Then
                If ModGlobal.BinAmLayerAktualisieren Then Exit Sub
                If ((System.Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.None)) Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If
            End If


            'Neuen Wert holen
            wert = CShort([Global].LesePVA(PVADResse()))
            maxwert = CShort([Global].LesePVA(MaxAdresse()))
            minwert = CShort([Global].LesePVA(MinAdresse()))


            ' The display value is clamped to 0..7 to fit the eight state slots; for example, 9
            ' becomes 7 and -2 becomes 0.
            If m_PVDarstellung.BitAnzahl > 0 Then
                ltemp = CShort([Global].LesePVA(m_PVDarstellung))

                If ltemp < 0 Then ltemp = 0
                If ltemp > 7 Then ltemp = 7 'Da 3 Bit Anzahl
            Else
                ltemp = wert
            End If

            'Plausibilitätskontrolle | Einschnüren der Werte
            If Not MaxAdresse.BitAnzahl <= 0 Then
                ' Limits apply only when their addresses have bits. The maximum is applied before
                ' the minimum, so with max 5 and min 2 a value of 9 becomes 5 and -1 becomes 2. If
                ' min exceeds max, the minimum wins.
                If wert >= maxwert Then
                    wert = maxwert
                End If
            End If
            If Not MinAdresse.BitAnzahl <= 0 Then
                If wert <= minwert Then
                    wert = minwert
                End If
            End If

            'VDA-Änderung tangieren den Wert
            bInvalidate = (wert <> PVWert) Or (ltemp <> m_WertDarstellung) Or (maxwert <> m_MaxWert) Or (minwert <> m_MinWert) Or (wert <> PVWert)
            'Erste Initialisierung | Änderung
            If Not m_bInitialized Or bInvalidate Then

                'Schalter darstellen oder nicht

                PVWert() = wert
                ' PVWert is stored before the blink mask is computed, because the branch without a
                ' display address reads it back.
                m_MinWert = minwert
                m_MaxWert = maxwert
                m_WertDarstellung = ltemp

                ' iBit is the blink mask for the current state: 2 to the state for states up to 7,
                ' so state 2 gives 4. A state above what BitAnzahl can hold gives 2^BitAnzahl − 1
                ' instead, so BitAnzahl 2 with state 5 gives 3. A state above 7 gives 128.
                iBit = 0
                [iF] = MyBase.Feldnummer
                [iF] = [iF]
                If (m_PVDarstellung.BitAnzahl > 0) Then
                    If (m_WertDarstellung > CInt(Math.Pow(2, m_PVDarstellung.BitAnzahl) - 1)) Then
                        iBit = CShort(CInt(Math.Pow(2, m_PVDarstellung.BitAnzahl)) - 1)
                    Else
                        If (m_WertDarstellung > 7) Then
                            iBit = 128
                        Else
                            iBit = CShort(Math.Pow(2, m_WertDarstellung))
                        End If
                    End If
                Else
                    If (PVWert > CInt(Math.Pow(2, PVADResse.BitAnzahl) - 1)) Then
                        iBit = CShort(CInt(Math.Pow(2, PVADResse.BitAnzahl)) - 1)
                    Else
                        If (PVWert > 7) Then
                            iBit = 128
                        Else
                            iBit = CShort(Math.Pow(2, PVWert))
                        End If
                    End If
                End If

                ' A nonzero FüNull And iBit turns blinking on; turning it off also restores the
                ' normal phase through BlinkenEinAus.
                If (FüNull And iBit) Then
                    BlinkenEinAus(True)
                Else
                    BlinkenEinAus(False)
                End If

                If Not m_bInitialized Then m_bInitialized = True

                'Wenn Text-Schalter, dann Text zuweisen
                If Not m_Symbol Then
                    'Keine Fehler zulassen. Problem bei großen Fenstern.
                    Try
                        Dim sText As String = ""

                        'Text-Schalter

                        iIndex = IndexSetzen(m_Texte, 0)

                        iFT = iFeldtexte(iIndex)
                        sText = GetFieldtext(iFT, ModGlobal.Projekt.AktuelleSprache + 1)
                        Text = sText
                    Catch ex2 As Exception
                    End Try
                End If

                ' The animation index uses the display value when that address exists, otherwise
                ' the limited value, clamped to 0..7 to fit m_animations.
                ltemp = wert
                If m_PVDarstellung.BitAnzahl > 0 Then ltemp = m_WertDarstellung

                If ltemp < 0 Then
                    ltemp = 0
                ElseIf ltemp > 7 Then
                    ltemp = 7
                End If

                '11.05.2015
                Static m_animationstatus As String = ""

                ' m_animationstatus is kept per control and remembers the path shown, so the
                ' browser reloads only when the state's path changes. Leaving an animated state
                ' removes and disposes the browser and clears the remembered path.
                If (Me.m_animations(ltemp) IsNot Nothing) AndAlso (Me.m_animations(ltemp) <> String.Empty) Then
                    Me.m_animated = True
                    If (Me.m_animationBox Is Nothing) Then
                        initAnimationBox()
                    End If
                    If m_animationstatus <> m_animations(ltemp) Then
                        m_animationstatus = Me.m_animations(ltemp)
                        Me.SetAnimation(Me.m_animations(ltemp))
                    End If
                Else
                    Me.m_animated = False
                    m_animationstatus = ""
                    If (Me.m_animationBox IsNot Nothing) Then
                        Me.Controls.Remove(Me.m_animationBox)
                        Me.m_animationBox.Dispose()
                        Me.m_animationBox = Nothing
                    End If
                End If

                ' During a layer update no repaint is requested from here.
                If ModGlobal.BinAmLayerAktualisieren Then Exit Sub

                Invalidate()
            End If

        Catch ex As Exception
            Dim m_strBuf As String = ex.ToString
            m_strBuf = m_strBuf
        End Try

    End Sub

    ''' <summary>
    ''' Losing focus clears the pressed look, so a press that is not released on this control does
    ''' not stay drawn.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)

        bMouseDown = False
        Invalidate()

    End Sub

    ''' <summary>
    ''' With a display address, the index is that address's value, and a value at or beyond
    ''' arr.Length returns the last index directly. Otherwise the base result is used. Either way
    ''' the index is then clamped to 0..7; for example, value 5 on a 16-slot color array gives 5. On
    ''' an exception the function returns 0.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As System.Array) As Int16
        Try
            Dim ix As Int16
            If (m_PVDarstellung.BitAnzahl > 0) Then
                Dim yData As System.Decimal

                yData = CType(m_WertDarstellung, Decimal)

                If (yData > Math.Pow(2, m_PVDarstellung.BitAnzahl) - 1) Then
                    ix = CShort(CInt(Math.Pow(2, m_PVDarstellung.BitAnzahl)) - 1)
                End If

                If yData >= arr.Length Then
                    Return CShort(arr.Length - 1)
                End If

                If (yData < 0) Then
                    ix = 0
                Else
                    ix = CShort(yData)
                End If
            Else
                ix = MyBase.IndexSetzen(arr)
            End If

            If ix < 0 Then
                ix = 0
            ElseIf ix > 7 Then
                ix = 7 'Da 3 Bit Anzahl
            End If
            IndexSetzen = ix
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' With a display address, a value above 2^BitAnzahl − 1 returns that maximum, a value above
    ''' the dimension's upper bound returns the bound, and a negative value returns 0. For example,
    ''' for m_Texte dimension 0 (bound 7) with BitAnzahl 3, value 6 gives 6. Otherwise the base
    ''' result is used, and an exception returns 0.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As System.Array, ByVal dimension As Integer) As Int16
        Try
            If m_PVDarstellung.BitAnzahl > 0 Then


                Dim yData As System.Decimal

                yData = CType(m_WertDarstellung, Decimal)

                If (yData > Math.Pow(2, m_PVDarstellung.BitAnzahl) - 1) Then
                    IndexSetzen = CShort(CInt(Math.Pow(2, m_PVDarstellung.BitAnzahl)) - 1)
                    Exit Function
                End If
                Dim i1 As Integer = arr.GetUpperBound(dimension)
                If (yData > CType(i1, Decimal)) Then
                    IndexSetzen = CShort(i1)
                    Exit Function
                End If

                If (yData < 0) Then
                    IndexSetzen = 0
                    Exit Function
                End If
                IndexSetzen = CShort(yData)
            Else
                IndexSetzen = MyBase.IndexSetzen(arr, dimension)
            End If
            Return IndexSetzen
        Catch ex As Exception

        End Try

    End Function

End Class
