' Implements a recipe button that raises OnRezeptSchalterClick, passing its SchalterFunktion and
' segment number. Its look comes from per-language font arrays and 16-entry color tables, or from
' the inherited FieldFontEx table when that table has more than three entries. It shows either
' text or a symbol, and each choice goes through the inherited IndexSetzen and the shared
' Projekt.AktuelleSprache. OnPaint draws into an off-screen bitmap and then copies it to the
' screen. PaintParent draws the same content straight onto a caller's bitmap at the control's own
' position. A release inside the control only marks the click as pending in ProcessUpEvent;
' Aktualisieren raises it once no mouse button is held.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Data.Odbc
Imports System.Security.Permissions

Public Class CRezeptSchalter
    Inherits CSteuerelement
    ''' <summary>
    ''' Action passed on with every click event; this class only forwards it and does not act on it.
    ''' </summary>
    Enum SchalterFunktion
        Speichern
        Laden
        Löschen
    End Enum
    ''' <summary>
    ''' Handlers receive the control, plus its Funktion and Segment as they are at the moment the
    ''' event is raised.
    ''' </summary>
    Public Delegate Sub OnRezeptSchalterClickEventHandler(ByVal Sender As CRezeptSchalter, ByVal Aktion As SchalterFunktion, ByVal Segment As Integer)
    Public Event OnRezeptSchalterClick As OnRezeptSchalterClickEventHandler
    Public Property Überschreiben() As OverwriteRecipeMode
        Get
            Überschreiben = m_overwriteMode
        End Get
        Set(ByVal Value As OverwriteRecipeMode)
            m_overwriteMode = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the text resolved by the last text-mode OnPaint; before the first such paint it keeps
    ''' the field's initial value.
    ''' </summary>
    Public ReadOnly Property Beschriftung() As String
        Get
            Beschriftung = m_Beschriftung
        End Get
    End Property
    Public Property Segment() As Integer
        Get
            Segment = m_Segment
        End Get
        Set(ByVal Value As Integer)
            m_Segment = Value
        End Set
    End Property
    Public Property Funktion() As SchalterFunktion
        Get
            Funktion = m_funktion
        End Get
        Set(ByVal Value As SchalterFunktion)
            m_funktion = Value
        End Set
    End Property
    ''' <summary>
    ''' Entries may be a Bitmap or an AlphaImaging.IImage; both paint paths pick one entry through
    ''' IndexSetzen and draw nothing for Nothing or any other type.
    ''' </summary>
    Public Property Symbole() As Object()
        Get
            Symbole = m_Symbole
        End Get
        Set(ByVal Value() As Object)
            m_Symbole = Value
        End Set
    End Property
    ''' <summary>
    ''' Paint code never reads these strings directly: it passes the array to IndexSetzen, uses the
    ''' result as an index into the inherited iFeldtexte, and resolves that id per language with
    ''' GetFieldtext.
    ''' </summary>
    Public Property Feldtexte() As String(,)
        Get
            Feldtexte = m_Texte
        End Get
        Set(ByVal Value As String(,))
            m_Texte = Value
        End Set
    End Property
    Public Property AlsSymbol() As Boolean
        Get
            AlsSymbol = m_Symbol
        End Get
        Set(ByVal Value As Boolean)
            m_Symbol = Value
        End Set
    End Property
    Public Property Ausrichtung() As Integer
        Get
            Ausrichtung = m_iAusrichtung
        End Get
        Set(ByVal Value As Integer)
            m_iAusrichtung = Value
        End Set
    End Property
    ''' <summary>
    ''' Per-language style bit masks at indexes 0 to 2, where bit 1 is bold, 2 italic, 4 strikeout
    ''' and 8 underline; used only when FieldFontEx is not in use.
    ''' </summary>
    Public Property Textparameter() As Integer()
        Get
            Textparameter = m_TextParameter
        End Get
        Set(ByVal Value() As Integer)
            m_TextParameter = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixteen colors by default; IndexSetzen chooses which one is painted.
    ''' </summary>
    Public Property Hintergrundfarben() As Color()
        Get
            Hintergrundfarben = m_Hintergründe
        End Get
        Set(ByVal Value() As Color)
            m_Hintergründe = Value
        End Set
    End Property
    Public Property Vordergrundfarben() As Color()
        Get
            Vordergrundfarben = m_Vordergründe
        End Get
        Set(ByVal Value() As Color)
            m_Vordergründe = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting it repaints right away, because both the text inset and the border depend on it.
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal value As Boolean)
            m_3DDarstellung = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the project-wide Projekt.AktuelleSprache, so setting it on one button
    ''' changes the language for every control that reads that value.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Return Projekt.AktuelleSprache
        End Get
        Set(ByVal value As Integer)
            Projekt.AktuelleSprache = value

        End Set
    End Property
    ''' <summary>
    ''' Unlike Schriftarten and Darstellung_3D, setting this does not invalidate, so a new size
    ''' shows only at the next repaint.
    ''' </summary>
    Public Property Schriftgrößen() As Integer()
        Get
            Return m_Schriftgrößen
        End Get
        Set(ByVal value As Integer())
            m_Schriftgrößen = value
        End Set
    End Property
    Public Property Schriftarten() As String()
        Get
            Return m_Schriftarten
        End Get
        Set(ByVal value As String())
            m_Schriftarten = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Picks the font family by the same rule as HoleSchriftart. If FieldFontEx has at least four
    ''' entries, it takes the current language's entry and maps it through glbFieldFontList;
    ''' otherwise it uses Schriftarten with the language clamped to 2.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get

            Dim UseFieldFontEx As Boolean = False
            GetFontName = ""
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                ' Languages above 2 share the last of the three per-language slots, so language 4
                ' reads index 2; negative values are not clamped.
                If Sprache > 2 Then Sprache = 2
                GetFontName = Schriftarten(Sprache)
            Else
                ' This branch indexes FieldFontEx with the unclamped language, so the table must
                ' cover that index.
                GetFontName = glbFieldFontList(CInt(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            End If

        End Get
    End Property
    ''' <summary>
    ''' Returns the raw style mask for the current language from the same source as GetFontName;
    ''' GetFontStyle decodes it.
    ''' </summary>
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get

            Dim UseFieldFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                If Sprache > 2 Then Sprache = 2
                GetFontStyleInteger = Textparameter(Sprache)
            Else
                GetFontStyleInteger = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

        End Get
    End Property
    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            Dim UseFieldFontEx As Boolean = False
            Dim ParamVal As Integer
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                If Sprache > 2 Then Sprache = 2
                ParamVal = Textparameter(Sprache)
            Else
                ParamVal = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

            Dim retFontStyle As FontStyle
            ' Decodes the mask bit by bit; for example, ParamVal 5 (1 + 4) gives Bold Or
            ' Strikeout, and 0 leaves the default Regular.
            If (ParamVal And 1) <> 0 Then retFontStyle = FontStyle.Bold
            If (ParamVal And 2) <> 0 Then retFontStyle = retFontStyle Or FontStyle.Italic
            If (ParamVal And 4) <> 0 Then retFontStyle = retFontStyle Or FontStyle.Strikeout
            If (ParamVal And 8) <> 0 Then retFontStyle = retFontStyle Or FontStyle.Underline
            GetFontStyle = retFontStyle

        End Get
    End Property
    ''' <summary>
    ''' Font size for the current language, chosen from FieldFontEx or Schriftgrößen by the same
    ''' rule as the other getters.
    ''' </summary>
    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim UseFieldFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                If Sprache > 2 Then Sprache = 2
                GetFontSize = Schriftgrößen(Sprache)
            Else
                GetFontSize = FieldFontEx(Projekt.AktuelleSprache).Fontsize
            End If

        End Get
    End Property
    ''' <summary>
    ''' Turns the selected foreground color into a Windows GDI COLORREF-style integer for
    ''' CFont.DrawTextExt: red in the low byte, then green, then blue, with the top byte zero.
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim ColorBytes() As Byte
            Dim cDevice As Integer = Vordergrundfarben(IndexSetzen(m_Vordergründe)).ToArgb()
            ' On a little-endian machine GetBytes yields blue, green, red, alpha, and the bytes
            ' are then reordered. For example, ARGB &HFF123456 gives bytes 56 34 12 FF, the
            ' rebuilt array is 12 34 56 00, and the result is &H00563412.
            ColorBytes = BitConverter.GetBytes(cDevice)
            ColorBytes(3) = 0
            Dim ColorReverseBytes(3) As Byte
            ColorReverseBytes(0) = ColorBytes(2)
            ColorReverseBytes(1) = ColorBytes(1)
            ColorReverseBytes(2) = ColorBytes(0)
            Return BitConverter.ToInt32(ColorReverseBytes, 0)
        End Get
    End Property
    ''' <summary>
    ''' Both constructors have empty bodies, so all state comes from the field initializers and the
    ''' base class constructor.
    ''' </summary>
    Public Sub New(ByVal InitValue As Decimal)

    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Raises the click left pending by ProcessUpEvent, but only once Control.MouseButtons reports
    ''' no button held. The flag is cleared before raising, so one release yields at most one event
    ''' from here.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        If m_callOnClick Then
            If MouseButtons = MouseButtons.None Then
                m_callOnClick = False
                RaiseEvent OnRezeptSchalterClick(Me, Funktion, m_Segment)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a new Font for the current language, which the caller must dispose. Returns Nothing
    ''' while BinAmLayerAktualisieren is set, and also when any lookup or the Font constructor
    ''' throws, such as on an index outside an array.
    ''' </summary>
    Public Function HoleSchriftart() As Font
        Try
            If BinAmLayerAktualisieren Then Return Nothing
            Dim SchriftArt As String = ""
            Dim UseFieldFontEx As Boolean = False
            SchriftArt = ""
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                If Sprache > 2 Then Sprache = 2
                SchriftArt = Schriftarten(Sprache)
                Dim Style As FontStyle
                If (Textparameter(Sprache) And 1) <> 0 Then Style = FontStyle.Bold
                If (Textparameter(Sprache) And 2) <> 0 Then Style = Style Or FontStyle.Italic
                If (Textparameter(Sprache) And 4) <> 0 Then Style = Style Or FontStyle.Strikeout
                If (Textparameter(Sprache) And 8) <> 0 Then Style = Style Or FontStyle.Underline
                Return New Font(SchriftArt, Schriftgrößen(Sprache), Style)
            Else
                SchriftArt = glbFieldFontList(CInt(FieldFontEx(Projekt.AktuelleSprache).FontNR))
                Dim Style As FontStyle
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then Style = FontStyle.Bold
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then Style = Style Or FontStyle.Italic
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then Style = Style Or FontStyle.Strikeout
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then Style = Style Or FontStyle.Underline
                Return New Font(SchriftArt, FieldFontEx(Projekt.AktuelleSprache).Fontsize, Style)
            End If
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Uses the same size and style rules as HoleSchriftart but a fixed family literal; the paint
    ''' paths call it when HoleSchriftart returns Nothing. It also returns Nothing while
    ''' BinAmLayerAktualisieren is set or on any exception.
    ''' </summary>
    Public Function HoleErsatzSchriftart() As Font
        Try
            If BinAmLayerAktualisieren Then Return Nothing
            Dim SchriftArt As String = "Microsoft Sans Serif"
            Dim UseFieldFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                UseFieldFontEx = False
            Else
                If FieldFontEx.Length > 3 Then
                    UseFieldFontEx = True
                Else
                    UseFieldFontEx = False
                End If
            End If
            If UseFieldFontEx = False Then
                Dim Sprache As Integer = Projekt.AktuelleSprache
                If Sprache > 2 Then Sprache = 2
                Dim Style As FontStyle
                If (Textparameter(Sprache) And 1) <> 0 Then Style = FontStyle.Bold
                If (Textparameter(Sprache) And 2) <> 0 Then Style = Style Or FontStyle.Italic
                If (Textparameter(Sprache) And 4) <> 0 Then Style = Style Or FontStyle.Strikeout
                If (Textparameter(Sprache) And 8) <> 0 Then Style = Style Or FontStyle.Underline
                Return New Font(SchriftArt, Schriftgrößen(Sprache), Style)
            Else
                Dim Style As FontStyle
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then Style = FontStyle.Bold
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then Style = Style Or FontStyle.Italic
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then Style = Style Or FontStyle.Strikeout
                If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then Style = Style Or FontStyle.Underline
                Return New Font(SchriftArt, FieldFontEx(Projekt.AktuelleSprache).Fontsize, Style)
            End If
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Draws the button onto a caller's bitmap, offsetting every coordinate by Left and Top so the
    ''' image lands where the control sits. Nothing is drawn when Rounded is above zero or the
    ''' control is Transparent. Any exception is swallowed, keeping whatever was drawn up to that
    ''' point.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Dim gx As Graphics = Nothing
        Try
            If Rounded > 0 Then
                Exit Sub
            End If
            gx = Graphics.FromImage(m_Bitmap)
            Dim mouseDown As Integer = -CInt(IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, PVADResse.Offset))
            If mouseDown < 0 Then mouseDown = 1
            Dim DrawText As Integer = 1
            ' As a side effect, sets the control's BackColor and ForeColor from the 16-entry
            ' tables through IndexSetzen.
            BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
            Dim Color As Color = Vordergrundfarben(IndexSetzen(m_Vordergründe))

            ForeColor = Color
            If Transparent Then Exit Sub
            ' With Effects 0, both colors passed to DrawEffect are the background color; any other
            ' effect also gets the foreground color.
            If Effects = 0 Then DrawEffect(gx, Effects, Left, Top, Width, Height, BackColor, BackColor) Else _
                 DrawEffect(gx, Effects, Left, Top, Width, Height, ForeColor, BackColor)
            'Rahmen zeichnen
            If AlsSymbol = False Then 'als Text
                If Transparent = True Then Exit Sub
                Dim Inschrift As String = ""
                Dim FeldTextId As Integer = Me.iFeldtexte(IndexSetzen(Me.m_Texte))
                ' GetFieldtext takes a one-based language number, hence AktuelleSprache + 1.
                Inschrift = GetFieldtext(FeldTextId, Projekt.AktuelleSprache + 1)

                Dim Breite As Integer
                Dim Hoehe As Integer
                Dim Top As Integer
                Dim Left As Integer

                ' In 3D mode the text area is inset by 2 pixels on every side so it stays inside
                ' the border; a 100 by 30 control gets a 96 by 26 area starting at 2,2.
                If Me.Darstellung_3D Then
                    Left = 2
                    Top = 2
                    Breite = Me.Width - 4
                    Hoehe = Me.Height - 4
                Else
                    Left = 0
                    Top = 0
                    Breite = Me.Width
                    Hoehe = Me.Height
                End If

                '23.03.2009: Ausrichtung des Feldtextes anpassen

                Left = Left + Me.Left
                ' Together with the preceding line, this moves the text rectangle into the
                ' caller's bitmap coordinates.
                Top = Top + Me.Top

                ' A positive TextWinkel sends the text through CFont.DrawTextExt with the window
                ' handle of fr and TextWinkel times 90. The alignment passed here is the constant
                ' DrawText, which is 1, not Ausrichtung.
                If Me.TextWinkel > 0 Then
                    Dim hWnd As IntPtr = IntPtr.Zero
                    hWnd = ModAPIWrapper.GetHwnd(fr)
                    CFont.DrawTextExt(gx, hWnd, Inschrift, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, Left, Top, Breite, Hoehe, DrawText)
                Else
                    ' Falls back to HoleErsatzSchriftart when the configured font cannot be built;
                    ' each call creates a new Font, so it is disposed right after drawing.
                    Dim objSchrift As Font = Me.HoleSchriftart
                    If objSchrift Is Nothing Then
                        objSchrift = Me.HoleErsatzSchriftart()
                    End If
                    DrawStringWordWrapped(gx, Inschrift, Left, Top, Breite, Hoehe, Color, objSchrift, DrawText)
                    If Not objSchrift Is Nothing Then
                        objSchrift.Dispose()
                    End If
                End If


            Else 'als Symbol

                ' IndexSetzen picks which of the Symbole entries is shown.
                Dim SymbolId As Integer = Me.IndexSetzen(Me.m_Symbole)
                If Not Me.Symbole(SymbolId) Is Nothing Then
                    Dim Modifier As Integer = 0
                    ' In 3D mode the image shrinks by 2 pixels per side, so the border drawn later
                    ' does not cover it.
                    If Me.m_3DDarstellung Then Modifier = 2

                    If TypeOf (Me.Symbole(SymbolId)) Is Bitmap Then
                        Dim imgAttr As New ImageAttributes
                        Dim tmpImage As Bitmap = DirectCast(Me.Symbole(SymbolId), System.Drawing.Bitmap)
                        If Not Me.Transparent OrElse Not BitmapHasAlpha(tmpImage) Then
                            gx.DrawImage(tmpImage, New Rectangle(Me.Left + Modifier, Me.Top + Modifier, Me.Width - (2 * Modifier), Me.Height - (2 * Modifier)), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, imgAttr)
                        End If
                        tmpImage = Nothing
                    ElseIf TypeOf (Me.Symbole(SymbolId)) Is AlphaImaging.IImage Then
                        ' ReleaseHdc follows the draw directly, because gx cannot be used for
                        ' other drawing while its HDC is held.
                        Dim hdc As IntPtr = gx.GetHdc
                        Dim Left As Integer = Me.Left + Modifier
                        Dim Top As Integer = Me.Top + Modifier
                        Dim Right As Integer = Left + Me.Width - Modifier
                        Dim Bottom As Integer = Top + Me.Height - Modifier
                        Dim tmpRect As New Rectangle(Me.Left + Modifier, Me.Top + Modifier, Me.Left + Me.Width - Modifier, Me.Top + Me.Height - Modifier)
                        Dim tmpSymbol As AlphaImaging.IImage = DirectCast(Me.Symbole(SymbolId), AlphaImaging.IImage)
                        Dim dummy_Offset As IntPtr
                        If Not Me.Transparent OrElse Not AlphaImaging.ImageHasAlpha(tmpSymbol) Then
                            tmpSymbol.Draw(hdc, tmpRect, dummy_Offset)
                        End If
                        gx.ReleaseHdc(hdc)
                        tmpSymbol = Nothing
                    End If
                End If
            End If

            ' The border is drawn last, over the content. Style 1 is used while Eingabefeld is set
            ' and the button is not pressed, and style 0 otherwise.
            If m_3DDarstellung Then
                If Me.Eingabefeld And Not bMouseDown Then
                    Draw3DBorder(gx, Me.Left, Me.Top, Me.Width, Me.Height, 1)
                Else
                    Draw3DBorder(gx, Me.Left, Me.Top, Me.Width, Me.Height, 0)

                End If
            End If


        Catch exp As Exception
        Finally
            ' The Graphics is disposed even after an exception; the bitmap itself stays with the
            ' caller.
            If Not gx Is Nothing Then gx.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Left empty so the default background fill is skipped; OnPaint covers the client area itself
    ''' by copying the off-screen bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

    End Sub
    ''' <summary>
    ''' Draws into the reused off-screen bitmap m_bmpOff and copies it to the screen in each branch.
    ''' Painting is skipped while Clear_Active is set or m_Aktualisieren is False.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        If Clear_Active = True Then Exit Sub
        If m_Aktualisieren = False Then Exit Sub

        BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
        ForeColor = Vordergrundfarben(IndexSetzen(m_Hintergründe))

        Dim bIsSynchronized As Boolean = False
        ' Static locals in an instance method keep one value per instance, starting at the
        ' position seen at the first paint. A later change of Left or Top sets bIsSynchronized, so
        ' a transparent button fetches its background again.
        Static X As Integer = Left
        Static Y As Integer = Top
        If Not X = Left Then
            X = Left
            bIsSynchronized = True
        End If
        If Not Y = Top Then
            Y = Top
            bIsSynchronized = True
        End If

        ' The first bitmap uses Width and Height. It is recreated whenever its size differs from
        ' ClientSize, and that recreation also forces a background refetch. A failed allocation
        ' leaves m_bmpOff as Nothing.
        If Me.m_bmpOff Is Nothing Then
            Me.m_bmpOff = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
        ElseIf Not m_bmpOff.Width = Me.ClientSize.Width Or Not m_bmpOff.Height = Me.ClientSize.Height Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
            Try
                m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
            Catch exp As Exception
            End Try
            bIsSynchronized = True
        End If

        Dim gx As Graphics = Graphics.FromImage(m_bmpOff)

        ' The background from fr is fetched only after a move or resize, not on every paint, and
        ' is kept in Hintergrundbild.
        If Me.Transparent Then
            If bIsSynchronized Then
                Hintergrundbild = fr.GetTransparentBackground4Control(Me)
            End If
        End If
        If Me.Transparent AndAlso Not Me.Hintergrundbild Is Nothing Then
            ' Copies the part of the background that lies under the control, with the source
            ' rectangle at Left and Top, into the bitmap's client area.
            gx.DrawImage(Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
        Else
            DrawEffect(Me, gx)
        End If

        'Rahmen zeichnen
        If m_3DDarstellung Then
            ' This border is painted for both modes before the content; symbol mode paints it
            ' again after the image, so the image cannot cover it.
            If Me.Eingabefeld And Not bMouseDown Then
                Draw3DBorder(Me, gx, 1)
            Else
                Draw3DBorder(Me, gx, 0)
            End If
        End If
        'Anzeigen
        If AlsSymbol = False Then 'als Text
            Dim Inschrift As String = ""
            Dim FeldTextId As Integer = Me.iFeldtexte(IndexSetzen(Me.m_Texte))
            Inschrift = GetFieldtext(FeldTextId, Projekt.AktuelleSprache + 1)
            ' Keeps the resolved text, so Beschriftung reports what was last shown.
            m_Beschriftung = Inschrift

            ' Rotated text goes through CFont.DrawTextExt with this control's own window handle
            ' and the stored Ausrichtung, using the same 2-pixel 3D inset as PaintParent.
            If Me.TextWinkel > 0 Then 'Feldtext drehen
                If Me.StatusAdresse.BitAnzahl > 0 Then
                    Me.DrawInactive(gx)
                End If
                e.Graphics.DrawImage(m_bmpOff, 0, 0)
                Dim hWnd As IntPtr = IntPtr.Zero
                hWnd = ModAPIWrapper.GetHwnd(Me)

                Dim Align As Integer
                Dim Top As Integer
                Dim Breite As Integer
                Dim Hoehe As Integer
                If Me.Darstellung_3D Then
                    Align = 2
                    Top = 2
                    Breite = Me.Width - 4
                    Hoehe = Me.Height - 4
                Else
                    Align = 0
                    Top = 0
                    Breite = Me.Width
                    Hoehe = Me.Height
                End If

                CFont.DrawTextExt(gx, hWnd, Inschrift, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, Align, Top, Breite, Hoehe, Me.m_iAusrichtung)
            Else
                Dim objSchrift As Font = Me.HoleSchriftart
                If objSchrift Is Nothing Then
                    objSchrift = Me.HoleErsatzSchriftart()
                End If

                ' Plain text fills the whole bitmap with no 3D inset, and Ausrichtung is passed as
                ' the alignment.
                DrawStringWordWrapped(gx, Inschrift, 0, 0, Width, Height, ForeColor, objSchrift, Me.m_iAusrichtung)

                If Not objSchrift Is Nothing Then
                    objSchrift.Dispose()
                End If

                ' The inactive overlay goes over the text, and only when the status address has at
                ' least one bit.
                If Me.StatusAdresse.BitAnzahl > 0 Then
                    Me.DrawInactive(gx)
                End If

                e.Graphics.DrawImage(m_bmpOff, 0, 0)
            End If
        Else 'als Symbol

            ' Uses the same selection and 2-pixel 3D inset as PaintParent, but in bitmap
            ' coordinates starting at 0,0.
            Dim SymbolId As Integer = Me.IndexSetzen(Me.m_Symbole)
            If Not Me.Symbole(SymbolId) Is Nothing Then
                Dim Modifier As Integer = 0
                If Me.m_3DDarstellung Then Modifier = 2
                If TypeOf (Me.Symbole(SymbolId)) Is Bitmap Then
                    Dim imgAttr As New ImageAttributes
                    Dim tmpImage As Bitmap = DirectCast(Me.Symbole(SymbolId), System.Drawing.Bitmap)
                    gx.DrawImage(tmpImage, New Rectangle(Modifier, Modifier, Me.Width - (2 * Modifier), Me.Height - (2 * Modifier)), 0, 0, tmpImage.Width, tmpImage.Height, GraphicsUnit.Pixel, imgAttr)
                    tmpImage = Nothing
                ElseIf TypeOf (Me.Symbole(SymbolId)) Is AlphaImaging.IImage Then
                    Dim hdc As IntPtr = gx.GetHdc
                    Dim tmpRect As New Rectangle(Modifier, Modifier, Me.Width - Modifier, Me.Height - Modifier)
                    Dim tmpSymbol As AlphaImaging.IImage = DirectCast(Me.Symbole(SymbolId), AlphaImaging.IImage)
                    Dim dummy_Offset As IntPtr
                    tmpSymbol.Draw(hdc, tmpRect, dummy_Offset)
                    gx.ReleaseHdc(hdc)
                    tmpSymbol = Nothing
                End If
            End If



            If m_3DDarstellung Then
                If Me.Eingabefeld And Not bMouseDown Then
                    Draw3DBorder(Me, gx, 1)
                Else
                    Draw3DBorder(Me, gx, 0)
                End If
            End If

            ' Overlays follow the border in a fixed order: inactive state, invalid online value,
            ' then the input frame, which is hidden while pressed. The finished bitmap is then
            ' copied to the screen.
            If StatusAdresse.BitAnzahl > 0 Then Call DrawInactive(gx)
            If Me.ValueIsInvalid Then Call Me.DrawInvalidOnlineValue(gx, Me.Width, Me.Height, Me.ForeColor)
            If Me.IsCurrentInputField AndAlso Not bMouseDown Then Me.DrawInputFrame(gx, Me.Width, Me.Height)
            e.Graphics.DrawImage(m_bmpOff, 0, 0)

        End If
        ' Only the Graphics is disposed; m_bmpOff is reused by the next paint and released in
        ' Dispose.
        gx.Dispose()
    End Sub
    ''' <summary>
    ''' When TouchDownHandled is set, the press was already processed elsewhere, so the flag is just
    ''' reset and ProcessDownEvent is not called again.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not Me.TouchDownHandled Then
            Me.ProcessDownEvent(e)
        Else
            Me.TouchDownHandled = False
        End If

    End Sub
    ''' <summary>
    ''' Clears the pressed state and repaints, but does not mark a click as pending; only
    ''' ProcessUpEvent does that.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        TouchUpHandled = False
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        bMouseDown = False
        Invalidate()
    End Sub
    ''' <summary>
    ''' MyBase.OnClick raises Click, which CRezeptSchalter_Click turns into OnRezeptSchalterClick.
    ''' </summary>
    Protected Overloads Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' True between a processed press and its release; it selects the pressed border style and
    ''' hides the input frame.
    ''' </summary>
    Private bMouseDown As Boolean

    ''' <summary>
    ''' Marks the button pressed and repaints, so the border switches to the pressed style.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        SetMouseDownStatus()
        bMouseDown = True
        Invalidate()

    End Sub

    ''' <summary>
    ''' Only a release that follows a processed press counts. A release outside the client bounds,
    ''' or while IsEnabled is False, cancels the click after the repaint; on a button 80 wide, X =
    ''' 80 is already outside. Otherwise the click is left pending for Aktualisieren.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        If bMouseDown Then
            Me.bMouseDown = False
            Invalidate()
            If e.X < 0 OrElse e.Y < 0 OrElse e.X >= Me.Width OrElse e.Y >= Me.Height OrElse Not IsEnabled() Then Return

            m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
            m_callOnClick = True

        End If

    End Sub
    ' Public function to get public access.
    Public Sub extClick()
        ' Raises the event at once, without any of the press, bounds or enabled checks.
        RaiseEvent OnRezeptSchalterClick(Me, Me.Funktion, Me.m_Segment)
    End Sub
    Private m_Eingabefeld As Boolean = True
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Three slots, indexes 0 to 2, one per language after clamping; Schriftarten and Schriftgrößen
    ''' use the same layout.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    Private m_funktion As SchalterFunktion
    Private m_Segment As Integer
    ''' <summary>
    ''' Declared 2 by 3; the paint code only passes it to IndexSetzen.
    ''' </summary>
    Private m_Texte(1, 2) As String
    ''' <summary>
    ''' Sixteen entries, indexes 0 to 15, as are the foreground colors.
    ''' </summary>
    Private m_Hintergründe(15) As Color
    Private m_Vordergründe(15) As Color
    Private m_Symbol As Boolean
    ''' <summary>
    ''' Two symbol slots, indexes 0 and 1.
    ''' </summary>
    Private m_Symbole(1) As Object
    Private m_overwriteMode As OverwriteRecipeMode
    ''' <summary>
    ''' Reported by Beschriftung until the first text-mode paint replaces it.
    ''' </summary>
    Private m_Beschriftung As String = "Rezept speichern"
#If COMPACTVERSION = 1 Then
    Private m_bmpOff As System.Drawing.Bitmap = Nothing
#Else
    Private m_bmpOff As System.Drawing.Bitmap = Nothing
#End If
    ''' <summary>
    ''' Set by ProcessUpEvent and cleared by Aktualisieren when it raises the pending click.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    Private m_mouseEventArgs As MouseEventArgs
    ''' <summary>
    ''' Default alignment passed to the text drawing in OnPaint.
    ''' </summary>
    Private m_iAusrichtung As Integer = 1
    ''' <summary>
    ''' Handles the control's own Click, including the one raised through OnClick.
    ''' </summary>
    Private Sub CRezeptSchalter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        RaiseEvent OnRezeptSchalterClick(Me, Me.Funktion, Me.m_Segment)
    End Sub
    ''' <summary>
    ''' Releases the off-screen bitmap and the region RGN before the base class disposes; the bitmap
    ''' is released whether or not disposing is True.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsNothing(Me.m_bmpOff) Then
            Me.m_bmpOff.Dispose()
            Me.m_bmpOff = Nothing
        End If
        DeleteRegion(Me, Me.RGN)
        MyBase.Dispose(disposing)
    End Sub

End Class
