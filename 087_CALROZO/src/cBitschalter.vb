' Shows a small integer state built from one or more single-bit process variables, either as text
' in the project's current language or as a symbol image, with colours chosen per state.
' Aktualisieren is the polling step. It collects the bits from consecutive variables or from
' elements of an array variable, clamps the result to optional limit addresses, stores it in
' PVWert, decides blinking from the FüNull mask and then invalidates. OnPaint draws into a cached
' off-screen bitmap and copies it to the screen. PaintParent draws similar content into a caller's
' bitmap at the control's own position. Mouse handling only reacts when a press started on the
' control, and for multi-bit addresses it defers the click until Aktualisieren sees all mouse
' buttons released.
Imports CALROZO.ModGlobal
Imports CALROZO.ModRegion
Imports System.Windows.Forms
Imports System.Drawing.Imaging

''' <summary>
''' Relies on CSteuerelement for PVADResse, PVWert, Eingabefeld, Transparent, FieldFontEx and the
''' drawing helpers used below.
''' </summary>
Public Class cBitschalter

    Inherits CSteuerelement

    ''' <summary>
    ''' Set by a press and cleared by a release, but only when Eingabefeld is set. While it is true,
    ''' the 3D border is drawn in style 0 and the input frame is left out, which gives the pressed
    ''' look.
    ''' </summary>
    Protected bMouseDown As Boolean

    ''' <summary>
    ''' Whether the current state should blink. It is derived from the FüNull bit of the current
    ''' value in the FüNull setter and in Aktualisieren, through BlinkenEinAus.
    ''' </summary>
    Protected m_Blinken As Boolean = False
    ''' <summary>
    ''' Blink phase, flipped by BlinkzustandWechseln. PaintParent uses it to swap foreground and
    ''' background colours, and both paint paths use it to pick the symbol. It is forced to True
    ''' whenever blinking is switched off.
    ''' </summary>
    Private m_BlinkZustand As Boolean
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' One style bitmask per language index 0 to 2: bit 1 bold, 2 italic, 4 strikeout, 8 underline.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    ''' <summary>
    ''' The first index is a state from 0 to 7 and the second a language from 0 to 2. The painting
    ''' code only uses this array to compute an index; the shown text comes from iFeldtexte.
    ''' </summary>
    Private m_Texte(7, 2) As String
    ''' <summary>
    ''' Sixteen entries, but OnPaint only reads indices 0 to 7, because it clamps PVWert to that
    ''' range.
    ''' </summary>
    Private m_Hintergründe(15) As Color
    Private m_Vordergründe(15) As Color
    Private m_Symbol As Boolean
    ''' <summary>
    ''' One symbol per state. Only Bitmap and AlphaImaging.IImage entries are drawn; other types are
    ''' ignored by both paint paths.
    ''' </summary>
    Private m_Symbole(7) As Object
    ''' <summary>
    ''' The limits read in the last accepted update. Aktualisieren compares these and m_MaxWert with
    ''' fresh reads to detect a change.
    ''' </summary>
    Private m_MinWert As Short
    Private m_MaxWert As Short
    '' 01.06.12 Buttons als Bitschalter. Wenn gedrückt wurde, und dann der
    '' Bildschirm geöffnet und geschlossen wurde - Buttons nicht mehr angezeigt
    Private m_bmpOff As Bitmap = Nothing

    ''' <summary>
    ''' Alignment code passed to DrawTextExt and DrawStringWordWrapped in OnPaint. PaintParent
    ''' passes its own fixed value instead.
    ''' </summary>
    Private m_iAusrichtung As Integer = 1

    ''' <summary>
    ''' Each ProcessDownEvent resets this flag to False.
    ''' </summary>
    Public Property TouchClicked As Boolean
        Get
            Return m_touchClicked
        End Get
        Set(value As Boolean)
            m_touchClicked = value
        End Set
    End Property

    ''' <summary>
    ''' When a symbol is shown, this returns an empty string. Assigning the property has no effect.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            If Me.AlsSymbol = False Then
                ' Mono legt das Fenster nur mit einem Text an; ein leerer Eintrag ist Nothing.
                Dim lang As Integer = Projekt.AktuelleSprache
                ' The language index is clamped to 2 because the second dimension of m_Texte holds
                ' only three languages. For example, language 4 reads column 2.
                If lang > 2 Then lang = 2
                Return m_Texte(IndexSetzen(m_Texte, 0), lang) & ""
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overridable ReadOnly Property Blinken() As Boolean
        Get
            Return m_Blinken
        End Get
    End Property

    ''' <summary>
    ''' The setter stores the mask and then re-derives m_Blinken from it without repainting.
    ''' </summary>
    Public Overrides Property FüNull() As Byte
        Get
            Return m_FüNull
        End Get
        Set(ByVal Value As Byte)
            m_FüNull = Value
            ' The mask bit is chosen by the current state. For example, PVWert 2 tests the value
            ' 4, so FüNull 6 (binary 110) makes state 2 blink.
            If (Me.FüNull And CInt(2 ^ Me.PVWert)) <> 0 Then
                m_Blinken = True
            Else
                m_Blinken = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' The array is stored by reference, so later element changes by the caller show up in painting
    ''' without a new assignment.
    ''' </summary>
    Public Property Symbole() As Object()
        Get
            Return m_Symbole
        End Get
        Set(ByVal NewValue() As Object)
            m_Symbole = NewValue
        End Set
    End Property

    Public Property Feldtexte() As String(,)
        Get
            Return m_Texte
        End Get
        Set(ByVal NewValue(,) As String)
            m_Texte = NewValue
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
        Set(ByVal Value() As Integer)
            m_TextParameter = Value
        End Set
    End Property

    Public Property Hintergrundfarben() As Color()
        Get
            Return m_Hintergründe
        End Get
        Set(ByVal Value() As Color)
            m_Hintergründe = Value
        End Set
    End Property

    Public Property Vordergrundfarben() As Color()
        Get
            Return m_Vordergründe
        End Get
        Set(ByVal Value() As Color)
            m_Vordergründe = Value
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal NewValue As Boolean)
            m_3DDarstellung = NewValue
            ' Repaints because the 3D flag changes both the 2-pixel text inset and the border.
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the project-wide Projekt.AktuelleSprache, so setting it changes the
    ''' language for every other reader of that value, not only for this control.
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

    Public Property Ausrichtung() As Integer
        Get
            Return m_iAusrichtung
        End Get
        Set(ByVal value As Integer)
            m_iAusrichtung = value
        End Set
    End Property

    '' neue Schriftart
    Public ReadOnly Property GetFontName() As String
        Get
            Dim sFontName As String
            ' The name is taken from FieldFontEx only when it has more than three entries, looked
            ' up in glbFieldFontList by FontNR. When FieldFontEx is Nothing or holds three or
            ' fewer entries, the per-language Schriftarten array is used.
            Dim useOldVersion As Boolean = False
            sFontName = ""
            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                ' Only this branch clamps the language to 2. The FieldFontEx branch indexes with
                ' the unclamped language.
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                sFontName = Schriftarten(lang)
            Else
                sFontName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            End If
            GetFontName = sFontName
        End Get
    End Property

    '' existiert nur, damit crossdesigner Zugriff auf laufende Nummer erhält
    Public ReadOnly Property GetFontStyleInteger As Integer
        Get
            ' Uses the same source choice as GetFontName, but returns the raw style bitmask rather
            ' than a decoded FontStyle.
            Dim useOldVersion As Boolean = False
            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                Return Textparameter(lang)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

        End Get

    End Property

    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            ' Decodes the style bitmask from the same source GetFontName would use into a
            ' System.Drawing FontStyle.
            Dim fTextParam As Integer
            Dim fsStyle As FontStyle
            Dim useOldVersion As Boolean = False
            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                fTextParam = Textparameter(lang)
            Else
                fTextParam = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If


            ' fsStyle starts as 0 (Regular), and each set bit adds a flag. For example, 9 (binary
            ' 1001) gives Bold or Underline, and 0 leaves Regular.
            If (fTextParam And 1) <> 0 Then
                fsStyle = FontStyle.Bold
            End If
            If (fTextParam And 2) <> 0 Then
                fsStyle = fsStyle Or FontStyle.Italic
            End If
            If (fTextParam And 4) <> 0 Then
                fsStyle = fsStyle Or FontStyle.Strikeout
            End If
            If (fTextParam And 8) <> 0 Then
                fsStyle = fsStyle Or FontStyle.Underline
            End If
            Return fsStyle
        End Get
    End Property

    '' neue Schriftart
    Public ReadOnly Property GetFontSize() As Integer
        Get
            ' Uses the same source choice as GetFontName: FieldFontEx.Fontsize when it has more
            ' than three entries, otherwise the per-language size.
            Dim useOldVersion As Boolean = False
            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                Return Schriftgrößen(lang)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).Fontsize
            End If

        End Get
    End Property
    Public ReadOnly Property GetForeColor() As Integer
        Get
            ' Produces a Win32-style 0x00BBGGRR colour for DrawTextExt. It uses the foreground
            ' colour in blink phase True and the background colour otherwise.
            Dim fColor() As Byte
            Dim bColor() As Byte
            Dim c As Integer
            If m_BlinkZustand Then
                c = (Vordergrundfarben(IndexSetzen(m_Vordergründe))).ToArgb
            Else
                c = (Hintergrundfarben(IndexSetzen(m_Hintergründe))).ToArgb
            End If
            ' BitConverter yields the ARGB integer in little-endian order: index 0 blue, 1 green,
            ' 2 red, 3 alpha. The bytes are then rearranged so red comes first.
            fColor = BitConverter.GetBytes(c)
            'und manuell wechseln.....

            fColor(3) = 0
            ' ReDim leaves bColor(3) at 0, so the result has no alpha. For example, opaque red
            ' 0xFFFF0000 becomes the bytes FF,00,00,00, which reads as 0x000000FF.
            ReDim bColor(3)
            bColor(0) = fColor(2)
            bColor(1) = fColor(1)
            bColor(2) = fColor(0)

            Return BitConverter.ToInt32(bColor, 0)
        End Get
    End Property

    ''' <summary>
    ''' This overload ignores InitValue and skips BlinkenEinAus, so m_BlinkZustand stays False here.
    ''' The parameterless constructor sets it to True.
    ''' </summary>
    Public Sub New(ByVal InitValue As Decimal)
        MyBase.New()
    End Sub

    Public Sub New()
        MyBase.New()

        ' m_Blinken is still False at this point, so this call switches blinking off and flips the
        ' phase to True. The first paint therefore uses the non-swapped colour order.
        BlinkenEinAus(Me.m_Blinken)

    End Sub

    ''' <summary>
    ''' Each call flips the phase and repaints, which alternates the colours or symbols while
    ''' blinking.
    ''' </summary>
    Public Overridable Sub BlinkzustandWechseln()
        m_BlinkZustand = Not m_BlinkZustand
        Invalidate()
    End Sub

    ''' <summary>
    ''' Switching off also forces the phase to True, so a control never stays in the swapped look
    ''' after blinking ends. Switching on only sets the flag; the phase changes only through
    ''' BlinkzustandWechseln.
    ''' </summary>
    Protected Overridable Sub BlinkenEinAus(ByVal EinAus As Boolean)
        If EinAus = False Then
            m_Blinken = False
            If m_BlinkZustand = False Then BlinkzustandWechseln()
        Else
            m_Blinken = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a font from the same source GetFontName uses, with the bitmask decoded as in
    ''' GetFontStyle. Any exception, such as a bad index or an unusable family, yields Nothing, so
    ''' callers fall back to HoleErsatzSchriftart.
    ''' </summary>
    Public Function HoleSchriftart() As Font

        Try

            Dim sFontName As String
            Dim useOldVersion As Boolean = False
            sFontName = ""
            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2

                sFontName = Schriftarten(lang)
                Dim fsStyle As FontStyle
                If (Textparameter(lang) And 1) <> 0 Then
                    fsStyle = FontStyle.Bold
                End If
                If (Textparameter(lang) And 2) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Italic
                End If
                If (Textparameter(lang) And 4) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Strikeout
                End If
                If (Textparameter(lang) And 8) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Underline
                End If
                ' The caller owns the returned Font and disposes it after drawing.
                HoleSchriftart = New Font(sFontName, CSng(Schriftgrößen(lang)), fsStyle)
            Else
                sFontName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))

                Dim fsStyle As FontStyle
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then
                    fsStyle = FontStyle.Bold
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Italic
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Strikeout
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Underline
                End If
                HoleSchriftart = New Font(sFontName, CSng(FieldFontEx(Projekt.AktuelleSprache).Fontsize), fsStyle)
            End If
        Catch
            HoleSchriftart = Nothing
        End Try

    End Function
    'Schriftart aus Win700 02.02.2012
    Public Function HoleErsatzSchriftart() As Font

        ' Uses the same size and style as HoleSchriftart, but with a fixed family, so it can serve
        ' as the fallback when the configured family fails. It also returns Nothing on any
        ' exception.
        Try

            Dim sFontName As String
            Dim useOldVersion As Boolean = False
            sFontName = "Microsoft Sans Serif"

            If FieldFontEx Is Nothing Then
                useOldVersion = False
            ElseIf FieldFontEx.Length > 3 Then
                useOldVersion = True
            End If

            If useOldVersion = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                Dim fsStyle As FontStyle
                If (Textparameter(lang) And 1) <> 0 Then
                    fsStyle = FontStyle.Bold
                End If
                If (Textparameter(lang) And 2) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Italic
                End If
                If (Textparameter(lang) And 4) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Strikeout
                End If
                If (Textparameter(lang) And 8) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Underline
                End If
                HoleErsatzSchriftart = New Font(sFontName, CSng(Schriftgrößen(lang)), fsStyle)
            Else
                Dim fsStyle As FontStyle
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then
                    fsStyle = FontStyle.Bold
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Italic
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Strikeout
                End If
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then
                    fsStyle = fsStyle Or FontStyle.Underline
                End If
                HoleErsatzSchriftart = New Font(sFontName, CSng(FieldFontEx(Projekt.AktuelleSprache).Fontsize), fsStyle)
            End If
        Catch
            HoleErsatzSchriftart = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Draws the control into a bitmap owned by the caller, using its Left and Top, so the bitmap
    ''' is expected to be in parent coordinates. Every exception is swallowed, so one failing
    ''' control does not stop the caller's loop.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Try
            ' Controls with Rounded above zero contribute nothing to the parent bitmap.
            If Rounded > 0 Then Exit Sub

            Dim m_Graphics As Graphics
            m_Graphics = Graphics.FromImage(m_Bitmap)

            Dim Zustand As Integer
            If IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, PVADResse.Offset) Then
                Zustand = 1
            Else
                Zustand = 0
            End If

            Dim AktiverText As Integer = 1
            Dim cColor As Color
            ' Phase True uses the configured background and foreground colours; phase False swaps
            ' them. That swap is what makes blinking visible here.
            If m_BlinkZustand Then
                BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
                cColor = Vordergrundfarben(IndexSetzen(m_Vordergründe))
                Me.ForeColor = cColor
            Else
                BackColor = Vordergrundfarben(IndexSetzen(m_Vordergründe))
                cColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
                Me.ForeColor = cColor
            End If

            If Transparent Then
            Else
                ' With Effects 0, DrawEffect gets BackColor for both colour arguments, giving a
                ' plain fill. Other effects get the foreground colour as the first colour.
                If Effects = 0 Then
                    DrawEffect(m_Graphics, Effects, Left, Top, Width, Height, BackColor, BackColor)

                Else

                    DrawEffect(m_Graphics, Effects, Left, Top, Width, Height, ForeColor, BackColor)

                End If

            End If

            If AlsSymbol = False Then
                If Transparent Then
                Else


                    Dim sText As String = ""
                    ' IndexSetzen picks a text slot, iFeldtexte maps it to a field text number,
                    ' and GetFieldtext is called with the current language increased by one.
                    Dim pos As Integer = IndexSetzen(m_Texte, 0)

                    Dim iFeldtext As Integer = iFeldtexte(pos)

                    sText = GetFieldtext(iFeldtext, Projekt.AktuelleSprache + 1)

                    Dim iLeft, iTop, iWidth, iHeight As Integer

                    ' The 3D look reserves 2 pixels on every side for the border. For example, a
                    ' 100x40 control gets a 96x36 text area at (2,2), which is then shifted by
                    ' Left and Top into parent coordinates.
                    If Darstellung_3D Then
                        iLeft = 2
                        iTop = 2
                        iWidth = Me.Width - 4
                        iHeight = Me.Height - 4
                    Else
                        iLeft = 0
                        iTop = 0
                        iWidth = Me.Width
                        iHeight = Me.Height
                    End If
                    iLeft = iLeft + Me.Left
                    iTop = iTop + Me.Top
                    ' TextWinkel counts quarter turns, so 1 draws at 90 degrees and 2 at 180.
                    ' Rotated text goes through DrawTextExt with the COLORREF from GetForeColor.
                    If TextWinkel > 0 Then

                        Dim l As IntPtr = System.IntPtr.Zero
                        l = GetHwnd(fr)

                        CFont.DrawTextExt(m_Graphics, l, sText, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, TextWinkel * 90, iLeft, iTop, iWidth, iHeight, AktiverText)
                    Else


                        ' Falls back to the fixed-family font when the configured one cannot be
                        ' created. Whichever font was made is disposed right after drawing.
                        Dim fnt As Font = HoleSchriftart()
                        If fnt Is Nothing Then
                            fnt = HoleErsatzSchriftart()
                        End If
                        DrawStringWordWrapped(m_Graphics, sText, iLeft, iTop, iWidth, iHeight, cColor, fnt, AktiverText)
                        If fnt Is Nothing = False Then
                            fnt.Dispose()
                        End If
                    End If

                End If
            Else
                Dim iSymbole As Integer
                ' Phase True takes the symbol slot from IndexSetzen. Otherwise slot 1 is used when
                ' PVWert is 0 and that slot is filled, and in every other case iSymbole keeps its
                ' default 0.
                If m_BlinkZustand Then
                    iSymbole = IndexSetzen(m_Symbole)
                Else
                    If PVWert = 0 And (Not m_Symbole(1) Is Nothing) Then
                        iSymbole = 1
                    End If
                End If

                If Symbole(iSymbole) Is Nothing = False Then
                    Dim iDrawBorder As Integer = 0
                    If m_3DDarstellung Then
                        iDrawBorder = 2
                    End If

                    If TypeOf Symbole(iSymbole) Is Bitmap Then
                        Dim imgAttr As New ImageAttributes

                        Dim bmpSymbol As Bitmap = CType(Symbole(iSymbole), Bitmap)

                        ' With Transparent set, only images without an alpha channel are drawn
                        ' into the parent bitmap; images with alpha are left out here.
                        If Transparent Then
                            Dim hasAlpha As Boolean = BitmapHasAlpha(bmpSymbol)
                            If hasAlpha = False Then
                                m_Graphics.DrawImage(bmpSymbol, New Rectangle(Left + iDrawBorder, Top + iDrawBorder, Width - 2 * iDrawBorder, Height - 2 * iDrawBorder), 0, 0, bmpSymbol.Width, bmpSymbol.Height, GraphicsUnit.Pixel, imgAttr)
                            End If
                        Else
                            m_Graphics.DrawImage(bmpSymbol, New Rectangle(Left + iDrawBorder, Top + iDrawBorder, Width - 2 * iDrawBorder, Height - 2 * iDrawBorder), 0, 0, bmpSymbol.Width, bmpSymbol.Height, GraphicsUnit.Pixel, imgAttr)
                        End If
                        bmpSymbol = Nothing
                    ElseIf TypeOf Symbole(iSymbole) Is AlphaImaging.IImage Then
                        ' While the HDC is held, the Graphics object must not be used. ReleaseHdc
                        ' below must therefore run before the border is drawn with m_Graphics.
                        Dim mHdc As IntPtr = m_Graphics.GetHdc
                        Dim l As Integer = Left + iDrawBorder
                        Dim t As Integer = Top + iDrawBorder
                        Dim r As Integer = l + Width - iDrawBorder
                        Dim b As Integer = t + Height - iDrawBorder

                        Dim rect As Rectangle = New Rectangle(Left + iDrawBorder, Top + iDrawBorder, Left + Width - iDrawBorder, Top + Height - iDrawBorder)
                        Dim imgSymbol As AlphaImaging.IImage = CType(Symbole(iSymbole), AlphaImaging.IImage)
                        If Transparent Then
                            Dim hasAlpha As Boolean = AlphaImaging.ImageHasAlpha(imgSymbol)
                            If hasAlpha = False Then

                                imgSymbol.Draw(mHdc, rect, IntPtr.Zero)
                            End If
                        Else
                            imgSymbol.Draw(mHdc, rect, IntPtr.Zero)
                        End If

                        m_Graphics.ReleaseHdc(mHdc)
                        imgSymbol = Nothing
                    End If
                End If
            End If
            ' Border style 1 is used for an input field that is not pressed, and style 0
            ' otherwise, matching the pressed look in OnPaint.
            If m_3DDarstellung Then
                If Eingabefeld And ((bMouseDown = False)) Then
                    Draw3DBorder(m_Graphics, Left, Top, Width, Height, 1)
                Else
                    Draw3DBorder(m_Graphics, Left, Top, Width, Height, 0)
                End If
            End If
            m_Graphics.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim m_Graphics As Graphics = Nothing
        Try
            ' Nothing is painted while Clear_Active is set or while m_Aktualisieren is False. The
            ' Finally block still runs on these exits.
            If Clear_Active Then
                Exit Sub
            End If

            If m_Aktualisieren = False Then Exit Sub

            Dim bLocationChanged As Boolean = False
            ' Static locals in an instance method are kept per instance between calls. They
            ' remember the last position so a move can be detected.
            Static lLeft As Integer = Me.Left

            Static lTop As Integer = Me.Top

            If lLeft <> Left Then
                lLeft = Left
                bLocationChanged = True
            End If

            If lTop <> Top Then
                lTop = Top
                bLocationChanged = True
            End If

            ' The off-screen bitmap is kept across paints and rebuilt only when its size no longer
            ' matches ClientSize. If rebuilding throws, m_bmpOff stays Nothing, and
            ' Graphics.FromImage then fails into the empty Catch.
            If (m_bmpOff Is Nothing) Then


                m_bmpOff = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)

            Else
                If ((m_bmpOff.Width = Me.ClientSize.Width) = False) Or ((m_bmpOff.Height = Me.ClientSize.Height) = False) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception

                    End Try

                    ' A resize is treated like a move, so a transparent control fetches its
                    ' background again.
                    bLocationChanged = True
                End If

            End If

            m_Graphics = Graphics.FromImage(m_bmpOff)

            ' The background for a transparent control is fetched only after a move or resize and
            ' reused otherwise.
            If Me.Transparent = True Then

                If bLocationChanged = True Then
                    Hintergrundbild = fr.GetTransparentBackground4Control(Me)

                End If
            End If

            If PVADResse.BitAnzahl > 0 Then
            Else
            End If

            ' The state is clamped to 0 to 7 to index the colour arrays. For example, PVWert 9
            ' uses colours 7 and -3 uses colours 0. In symbol mode, the bitmap is not cleared.
            If Me.AlsSymbol = False Then
                Dim i As Integer = PVWert
                If i < 0 Then i = 0
                If i > 7 Then i = 7
                BackColor = Hintergrundfarben(i)

                Me.ForeColor = Me.Vordergrundfarben(i)

                If m_BlinkZustand Then

                Else

                End If
                m_Graphics.Clear(Me.BackColor)
            End If


            If Me.Transparent = True Then
                If Hintergrundbild IsNot Nothing Then
                    ' Copies the part of the background image at the control's Left and Top into
                    ' the client area, so the parent's picture shows through.
                    m_Graphics.DrawImage(Hintergrundbild, Me.ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)

                Else
                    DrawEffect(Me, e.Graphics)

                End If

            Else
                DrawEffect(Me, e.Graphics)

            End If

            '' gehoert nach paint hintergrund

            If m_3DDarstellung Then
                If Eingabefeld And Not bMouseDown Then

                    Draw3DBorder(Me, m_Graphics, 1)

                Else
                    Draw3DBorder(Me, m_Graphics, 0)

                End If
            End If

            If Me.AlsSymbol = False Then


                Dim sText As String = ""
                Dim pos As Integer = IndexSetzen(m_Texte, 0)

                Dim iFeldtext As Integer = iFeldtexte(pos)

                sText = GetFieldtext(iFeldtext, Projekt.AktuelleSprache + 1)


                ' When the state has no text, the inactive overlay is still applied and the buffer
                ' is shown before returning. The invalid-value and input-frame overlays are
                ' skipped in this case.
                If Len(sText) = 0 Then
                    If StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_Graphics)


                    e.Graphics.DrawImage(m_bmpOff, 0, 0)
                    Exit Sub
                End If

                Dim iLeft, iTop, iWidth, iHeight As Integer

                ' Here the inset is in client coordinates, unlike PaintParent, which adds Left and
                ' Top.
                If Darstellung_3D Then
                    iLeft = 2
                    iTop = 2
                    iWidth = Me.Width - 4
                    iHeight = Me.Height - 4
                Else
                    iLeft = 0
                    iTop = 0
                    iWidth = Me.Width
                    iHeight = Me.Height
                End If

                If TextWinkel > 0 Then
                    If StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_Graphics)
                    If ValueIsInvalid() = True Then
                        DrawInvalidOnlineValue(m_Graphics, Width, Height, ForeColor)
                    End If
                    If IsCurrentInputField() AndAlso bMouseDown = False Then
                        DrawInputFrame(m_Graphics, Width, Height)

                    End If

                    e.Graphics.DrawImage(m_bmpOff, 0, 0)
                    Dim l As IntPtr = System.IntPtr.Zero
                    l = GetHwnd(Me)

                    ' The angle is TextWinkel quarter turns, as in PaintParent, but the alignment
                    ' comes from Ausrichtung.
                    CFont.DrawTextExt(m_Graphics, l, sText, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, TextWinkel * 90, iLeft, iTop, iWidth, iHeight, Ausrichtung)
                Else
                    ' Uses the same fallback order as PaintParent: the configured font, then the
                    ' fixed-family substitute. The font is disposed after drawing.
                    Dim fnt As Font = HoleSchriftart()

                    If fnt Is Nothing Then
                        fnt = HoleErsatzSchriftart()
                    End If
                    DrawStringWordWrapped(m_Graphics, sText, iLeft, iTop, iWidth, iHeight, ForeColor, fnt, Ausrichtung)

                    If fnt Is Nothing = False Then
                        fnt.Dispose()
                    End If

                    ' Overlays are drawn after the text so they cover it: inactive status, invalid
                    ' online value, then the input frame when this is the current input field and
                    ' not pressed.
                    If StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_Graphics)
                    If ValueIsInvalid() = True Then
                        DrawInvalidOnlineValue(m_Graphics, Width, Height, ForeColor)
                    End If
                    If IsCurrentInputField() AndAlso bMouseDown = False Then
                        DrawInputFrame(m_Graphics, Width, Height)
                    End If

                    ' Group highlighting is skipped entirely when FieldgroupableBlocked is set.
                    ' The edit-mode highlight is drawn only for input fields; the rectangle
                    ' highlight is drawn for any field.
                    If FieldgroupableBlocked = False Then
                        If glb_GroupEditMode AndAlso Me.Eingabefeld Then
                            DrawGrouped(m_Graphics, CInt(GroupMode_Choosen))

                        End If


                        If GroupMode_Rectangle = True Then
                            DrawGrouped(m_Graphics, 1)
                        End If
                    End If
                    e.Graphics.DrawImage(m_bmpOff, 0, 0)
                End If

            Else
                ' Phase False always shows symbol 0. Phase True lets IndexSetzen choose, so
                ' blinking alternates between slot 0 and the state's own symbol.
                Dim iSymbole As Integer
                If m_BlinkZustand = False Then
                    iSymbole = 0
                Else
                    iSymbole = IndexSetzen(m_Symbole)
                End If

                If Symbole(iSymbole) Is Nothing = False Then

                    Dim iDrawBorder As Integer = 0
                    If m_3DDarstellung Then
                        iDrawBorder = 2
                    End If

                    If TypeOf Symbole(iSymbole) Is Bitmap Then
                        Dim imgAttr As New ImageAttributes

                        Dim bmpSymbol As Bitmap = CType(Symbole(iSymbole), Bitmap)
                        ' The bitmap is stretched from its full pixel size into the client area,
                        ' minus a 2-pixel margin when 3D is on.
                        m_Graphics.DrawImage(bmpSymbol, New Rectangle(iDrawBorder, iDrawBorder, Width - 2 * iDrawBorder, Height - 2 * iDrawBorder), 0, 0, bmpSymbol.Width, bmpSymbol.Height, GraphicsUnit.Pixel, imgAttr)

                        bmpSymbol = Nothing
                    ElseIf TypeOf Symbole(iSymbole) Is AlphaImaging.IImage Then
                        ' The HDC is released right after drawing, before the Graphics is used
                        ' again for the border and overlays.
                        Dim mHdc As IntPtr = m_Graphics.GetHdc
                        Dim rect As Rectangle = New Rectangle(iDrawBorder, iDrawBorder, Width - iDrawBorder, Height - iDrawBorder)
                        Dim imgSymbol As AlphaImaging.IImage = CType(Symbole(iSymbole), AlphaImaging.IImage)
                        imgSymbol.Draw(mHdc, rect, IntPtr.Zero)
                        m_Graphics.ReleaseHdc(mHdc)
                        imgSymbol = Nothing
                    End If
                End If
                If m_3DDarstellung Then
                    If Eingabefeld And ((bMouseDown = False)) Then

                        Draw3DBorder(Me, m_Graphics, 1)

                    Else
                        Draw3DBorder(Me, m_Graphics, 0)

                    End If
                End If

                If StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_Graphics)
                If ValueIsInvalid() = True Then
                    DrawInvalidOnlineValue(m_Graphics, Width, Height, ForeColor)
                End If
                If IsCurrentInputField() AndAlso bMouseDown = False Then
                    DrawInputFrame(m_Graphics, Width, Height)
                End If

                If FieldgroupableBlocked = False Then
                    If glb_GroupEditMode AndAlso Me.Eingabefeld Then
                        DrawGrouped(m_Graphics, CInt(GroupMode_Choosen))

                    End If

                    If GroupMode_Rectangle = True Then
                        DrawGrouped(m_Graphics, 1)
                    End If
                End If
                e.Graphics.DrawImage(m_bmpOff, 0, 0)


            End If

        Catch
        Finally
            ' Runs on every exit, including the early returns, so the Graphics made from the
            ' off-screen bitmap is never left open.
            If m_Graphics IsNot Nothing Then m_Graphics.Dispose()
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' When the touch path has already handled the press, this mouse-down is consumed by
        ' clearing the flag, so one press is not processed twice.
        If TouchDownHandled = False Then
            ProcessDownEvent(e)

        Else
            TouchDownHandled = False
        End If

    End Sub


    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' Records the button and the mouse-up status, and releases the pressed look for input
        ' fields. Raising the click is left to ProcessUpEvent.
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If Eingabefeld Then


            bMouseDown = False

            Invalidate()
        End If
    End Sub


    Public Overrides Sub ProcessDownEvent(ByVal e As MouseEventArgs)

        ' Every press clears TouchClicked. Only input fields take the pressed look and repaint.
        SetMouseDownStatus()

        m_touchClicked = False

        If Eingabefeld Then
            bMouseDown = True
            Invalidate()
        End If

    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)

        ' A click is raised only for an input field whose press started here (bMouseDown) and
        ' ended inside the control's bounds while enabled.
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If Eingabefeld Then
            If bMouseDown Then
                bMouseDown = False
                Invalidate()
                ' The coordinates are relative to the control. For example, on a 100x40 control a
                ' release at (100,10) is outside and raises no click.
                If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height Then

                    If IsEnabled() Then
                        ' With more than one bit, the click is stored and raised later by
                        ' Aktualisieren once no mouse button is held. A single-bit switch clicks
                        ' at once.
                        If PVADResse.BitAnzahl > 1 Then
                            m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                            m_callOnClick = True

                        Else
                            MyBase.OnClick(e)
                        End If

                    End If
                End If
            End If
        End If

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            ' Releases the off-screen buffer and the region before the base class disposes.
            If IsNothing(m_bmpOff) = False Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
            End If

            DeleteRegion(Me, RGN)

            MyBase.Dispose(disposing)


            ' Returning here skips the second base call after a normal run.
            Return

        Catch
        End Try


        ' Reached only when a step above threw, so the base Dispose is still attempted.
        Try
            MyBase.Dispose(disposing)

        Catch ex As Exception

        End Try

    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub
    Dim pr_Offset_Array As Integer = 0
    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array
        End Get
        Set(ByVal value As Integer)
            ' Negative offsets are stored as 0. Offsets past the end of the array are clamped in
            ' Aktualisieren, not here.
            If value < 0 Then value = 0
            pr_Offset_Array = value
        End Set
    End Property

    Public Overrides Sub Aktualisieren()

        Try
            ' Raises a click deferred by ProcessUpEvent, but only once Control.MouseButtons
            ' reports no button held. Until then, the flag stays set for later calls.
            If m_callOnClick Then
                If Control.MouseButtons = 0 Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If

            End If

            Dim bArray As Boolean = False
            bArray = False
            ' Variable type 8 marks an array variable, whose values come from ht_ARRAY instead of
            ' consecutive VDF entries.
            Dim b As Byte = VDF(Me.PVADResse.GR, Me.PVADResse.PV).VariablenTyp
            If b = 8 Then bArray = True

            Dim iNeuerWert As Short


            If bArray Then
                ' The key is the group and variable number, each padded to three digits. For
                ' example, group 5 and variable 12 give "005012".
                Dim sKey As String = Format(PVADResse.GR, "000") & Format(PVADResse.PV, "000")
                If ht_ARRAY.ContainsKey(sKey) Then
                    Dim iArrayWert As Integer
                    Dim uct As New ht_ARRAY_Content_Structure
                    uct = CType(ht_ARRAY.Item(sKey), ht_ARRAY_Content_Structure)

                    Dim i As Integer = 0
                    i = ArrayItem
                    ' Element indices are clamped to the last element, so an ArrayItem past the
                    ' end reads that last element again.
                    If i > uct.INT_ARRAY.Length - 1 Then i = uct.INT_ARRAY.Length - 1
                    iNeuerWert = uct.INT_ARRAY(i)

                    ' Bit x of the new value is bit 0 of element ArrayItem+x. For example, with
                    ' BitAnzahl 3 and elements 1,0,1, the result is 1+4=5.
                    For x As Integer = 0 To PVADResse.BitAnzahl - 1

                        i = ArrayItem + x
                        If i > uct.INT_ARRAY.Length - 1 Then i = uct.INT_ARRAY.Length - 1

                        If (uct.INT_ARRAY(i) And 1) <> 0 Then
                            iArrayWert = iArrayWert + 2 ^ x
                        End If
                    Next
                    iNeuerWert = iArrayWert
                Else
                    ' Without an array entry, the whole update is skipped, including the initial
                    ' one.
                    Exit Sub
                End If

            Else
                Dim iWert As Integer
                ' Bit x comes from bit 0 of variable PV+x in the same group. With BitAnzahl 0, the
                ' loop does not run and the value is 0.
                For x As Integer = 0 To PVADResse.BitAnzahl - 1
                    If (VDF(Me.PVADResse.GR, Me.PVADResse.PV + x).Wert And 1) <> 0 Then
                        iWert = iWert + 2 ^ x
                    End If

                Next

                iNeuerWert = iWert

            End If

            Dim MaximumNeu As Short = LesePVA(Me.MaxAdresse)
            Dim MinimumNeu As Short = LesePVA(Me.MinAdresse)

            ' A limit is applied only when its address has bits. For example, with a maximum of 3,
            ' a collected value of 5 becomes 3.
            If Me.MaxAdresse.BitAnzahl > 0 Then
                If iNeuerWert >= MaximumNeu Then iNeuerWert = MaximumNeu
            End If
            If Me.MinAdresse.BitAnzahl > 0 Then
                If iNeuerWert <= MinimumNeu Then iNeuerWert = MinimumNeu
            End If
            ' An update counts as a change when the value or either limit differs from the stored
            ' ones.
            Dim Aktualisieren_Change As Boolean = (iNeuerWert <> Me.PVWert) Or (MaximumNeu <> m_MaxWert) Or (MinimumNeu <> m_MinWert) Or (iNeuerWert <> PVWert)

            ' A change in the invalid-value status repaints even when the value itself is
            ' unchanged.
            If ValueIsInvalid_Changed Then Invalidate()
            ' The first call always goes through, so PVWert, the limits and the blink flag get set
            ' even when the value equals the defaults.
            If Me.m_bInitialized = False Or Aktualisieren_Change = True Then
                PVWert = iNeuerWert
                m_MinWert = MinimumNeu
                m_MaxWert = MaximumNeu

                Dim m_2NeuerWert As Integer = 0
                ' Values above the largest value the bits can hold test the whole bit range. For
                ' example, BitAnzahl 2 and PVWert 5 test the mask 3 against FüNull.
                If PVWert > 2 ^ PVADResse.BitAnzahl - 1 Then
                    m_2NeuerWert = 2 ^ PVADResse.BitAnzahl - 1
                Else
                    ' States of 8 or more give a mask outside the Byte FüNull, so they do not blink.
                    m_2NeuerWert = CInt(2 ^ PVWert)
                End If

                If (Me.FüNull And m_2NeuerWert) <> 0 Then
                    BlinkenEinAus(True)
                Else
                    BlinkenEinAus(False)
                End If


                If m_bInitialized = False Then
                    m_bInitialized = True
                End If

                ' When BinAmLayerAktualisieren is set, the state is stored but the repaint is left
                ' out.
                If BinAmLayerAktualisieren Then Exit Sub
                Invalidate()
            End If


        Catch

        End Try

    End Sub

    '' 11.02.11
    '' Angepasst für das Paint Event mit Hintergrundbild


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Records the mouse button on the MouseUp event, as OnMouseUp and ProcessUpEvent also do.
    ''' </summary>
    Private Sub cBitschalter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        SetzeSystemEreignisMaustaste(e)

    End Sub
    ''' <summary>
    ''' Public so other code can reset it and force the next Aktualisieren to apply values
    ''' unconditionally.
    ''' </summary>
    Public m_bInitialized As Boolean = False
    Private m_touchClicked As Boolean = False
    ''' <summary>
    ''' Set when a multi-bit click was deferred in ProcessUpEvent, and cleared when Aktualisieren
    ''' raises it.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    ''' <summary>
    ''' A copy of the release's button and coordinates, passed to OnClick when the deferred click
    ''' fires.
    ''' </summary>
    Private m_mouseEventArgs As MouseEventArgs
End Class
