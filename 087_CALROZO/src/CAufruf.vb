' A clickable field that raises OnAufruf and draws either a language-dependent text or a symbol.
' OnAufruf fires on a click, on a release inside the field, or when bit 1 of the field's process
' word turns on. Aktualisieren polls that word: bit 0 sets the locked state, which blocks keys,
' clicks and the pressed look, and switches colours and symbol to index 1. Font name, size and
' style come from three per-language local arrays, or from the shared font list when FieldFontEx
' has more than three entries. OnPaint composes everything in an off-screen bitmap, while
' PaintParent draws the same content into a parent bitmap at the control's position.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class CAufruf
    Inherits CSteuerelement

    Public Event OnAufruf(sender As CAufruf)

    ''' <summary>
    ''' Pressed state, set on a down event and cleared on release while unlocked; the raised 3D
    ''' border (style 1) is drawn on input fields only while this is False.
    ''' </summary>
    Private bMouseDown As Boolean
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Font style bit flags per language 0 to 2: 1 bold, 2 italic, 4 strikeout, 8 underline, so 5
    ''' means bold and strikeout.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    Private m_Texte(1, 2) As String
    ''' <summary>
    ''' These two-entry arrays, like m_Vordergründe and m_Symbole, hold index 0 for the unlocked
    ''' state and index 1 for the locked state, since OnPaint indexes them with
    ''' Convert.ToInt16(m_bGesperrt), which is 0 for False and 1 for True.
    ''' </summary>
    Private m_Hintergründe(1) As Color
    Private m_Vordergründe(1) As Color
    Private m_Symbol As Boolean
    Private m_Symbole(1) As Object
    Private m_strAufruf As String = String.Empty
    Private m_bGesperrt As Boolean = False
    ''' <summary>
    ''' Stays False until the first complete Aktualisieren pass, so a trigger bit that is already on
    ''' at start-up is taken as the baseline and does not raise OnAufruf.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' Last seen value of bit 1 of the process word, kept to detect the change from off to on.
    ''' </summary>
    Private m_bAufruf As Boolean = False
    ''' <summary>
    ''' Off-screen drawing buffer matching the client size; it is rebuilt when the size changes and
    ''' released in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    Private m_iAusrichtung As Integer = 1

    ''' <summary>
    ''' Only Aktualisieren changes this, from bit 0 of the process word; while it is True, keys,
    ''' clicks and mouse presses are ignored.
    ''' </summary>
    ReadOnly Property Gesperrt As Boolean
        Get
            Return m_bGesperrt
        End Get
    End Property

    Property Aufruf As String
        Get
            Return m_strAufruf
        End Get
        Set(Value As String)
            m_strAufruf = Value
        End Set
    End Property

    Property Ausrichtung As Integer
        Get
            Return m_iAusrichtung
        End Get
        Set(Value As Integer)
            m_iAusrichtung = Value
        End Set
    End Property
    ''' <summary>
    ''' Getter and setter share the array instance, so changing an element changes what the control
    ''' draws; unlike Darstellung_3D and Schriftarten, setting this does not trigger a repaint.
    ''' </summary>
    Property Symbole As Object()
        Get
            Return m_Symbole
        End Get
        Set(Value As Object())
            m_Symbole = Value
        End Set
    End Property
    Property Feldtexte As String(,)
        Get
            Return m_Texte
        End Get
        Set(Value As String(,))
            m_Texte = Value
        End Set
    End Property
    Property AlsSymbol As Boolean
        Get
            Return m_Symbol
        End Get
        Set(Value As Boolean)
            m_Symbol = Value
        End Set
    End Property
    Property Textparameter As Integer()
        Get
            Return m_TextParameter
        End Get
        Set(Value As Integer())
            m_TextParameter = Value
        End Set
    End Property
    Property Hintergrundfarben As Color()
        Get
            Return m_Hintergründe
        End Get
        Set(Value As Color())
            m_Hintergründe = Value
        End Set
    End Property
    Property Vordergrundfarben As Color()
        Get
            Return m_Vordergründe
        End Get
        Set(Value As Color())
            m_Vordergründe = Value
        End Set
    End Property
    Property Darstellung_3D As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(Value As Boolean)
            m_3DDarstellung = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Not stored per control: it reads and writes Projekt.AktuelleSprache, which every language
    ''' lookup in this class uses.
    ''' </summary>
    Property Sprache As Integer
        Get
            Return Projekt.AktuelleSprache
        End Get
        Set(Value As Integer)
            Projekt.AktuelleSprache = Value
        End Set
    End Property
    Property Schriftgrößen As Integer()
        Get
            Return m_Schriftgrößen
        End Get
        Set(Value As Integer())
            m_Schriftgrößen = Value
        End Set
    End Property
    Property Schriftarten As String()
        Get
            Return m_Schriftarten
        End Get
        Set(Value As String())
            m_Schriftarten = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Picks the font source the same way as the other font getters and HoleSchriftart. FieldFontEx
    ''' is used only when it has more than three entries, and it is indexed by the raw language.
    ''' Otherwise Schriftarten is indexed with the language capped at 2, so language 4 uses entry 2.
    ''' </summary>
    ReadOnly Property GetFontName As String
        Get
            Dim strName As String
            Dim bFontEx As Boolean = False
            strName = ""
            If FieldFontEx Is Nothing Then
                bFontEx = False
            Else
                If FieldFontEx.Length > 3 Then bFontEx = True
            End If
            If Not bFontEx Then
                Dim iSprache As Integer = Projekt.AktuelleSprache
                If iSprache > 2 Then iSprache = 2
                strName = Schriftarten(iSprache)
            Else
                strName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            End If
            Return strName
        End Get
    End Property
    ReadOnly Property GetFontStyleInteger As Integer
        Get
            Dim bFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                bFontEx = False
            Else
                If FieldFontEx.Length > 3 Then bFontEx = True
            End If
            If Not bFontEx Then
                Dim iSprache As Integer = Projekt.AktuelleSprache
                If iSprache > 2 Then iSprache = 2
                Return Textparameter(iSprache)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property
    ''' <summary>
    ''' Decodes the bit flags into a FontStyle. With parameter 0 no flag is set and the default
    ''' Regular is returned; 11 (1+2+8) gives Bold, Italic and Underline.
    ''' </summary>
    ReadOnly Property GetFontStyle As FontStyle
        Get
            Dim Stil As FontStyle
            Dim iParameter As Integer
            Dim bFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                bFontEx = False
            Else
                If FieldFontEx.Length > 3 Then bFontEx = True
            End If
            If Not bFontEx Then
                Dim iSprache As Integer = Projekt.AktuelleSprache
                If iSprache > 2 Then iSprache = 2
                iParameter = Textparameter(iSprache)
            Else
                iParameter = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
            If (iParameter And 1) <> 0 Then Stil = FontStyle.Bold
            If (iParameter And 2) <> 0 Then Stil = Stil Or FontStyle.Italic
            If (iParameter And 4) <> 0 Then Stil = Stil Or FontStyle.Strikeout
            If (iParameter And 8) <> 0 Then Stil = Stil Or FontStyle.Underline
            Return Stil
        End Get
    End Property
    ReadOnly Property GetFontSize As Integer
        Get
            Dim bFontEx As Boolean = False
            If FieldFontEx Is Nothing Then
                bFontEx = False
            Else
                If FieldFontEx.Length > 3 Then bFontEx = True
            End If
            If Not bFontEx Then
                Dim iSprache As Integer = Projekt.AktuelleSprache
                If iSprache > 2 Then iSprache = 2
                Return Schriftgrößen(iSprache)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).Fontsize
            End If
        End Get
    End Property
    ''' <summary>
    ''' While locked, key events return before the base class handling runs.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        If m_bGesperrt Then Return
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
        If m_bGesperrt Then Return
        MyBase.OnKeyUp(e)
    End Sub
    ''' <summary>
    ''' Raises OnAufruf unless TouchUpHandled is set. Both touch flags are cleared afterwards in
    ''' either case, so the next interaction starts from a clean state. Aktualisieren and
    ''' RaiseOnClick also come through here, passing Nothing.
    ''' </summary>
    Protected Overrides Sub OnClick(e As System.EventArgs)
        If m_bGesperrt Then Exit Sub

        If Not TouchUpHandled Then
            Me.Focus()
            RaiseEvent OnAufruf(Me)
        End If

        TouchDownHandled = False
        TouchUpHandled = False
    End Sub

    ''' <summary>
    ''' Builds a new Font from the same sources as the Get properties; the callers in this class
    ''' dispose it after drawing. Any exception, such as an unknown font name or an index outside
    ''' the arrays, yields Nothing.
    ''' </summary>
    Public Function HoleSchriftart() As Font
        Dim Stil As FontStyle
        Dim fNeu As Font
        Try
            Dim strName As String
            Dim bFontEx As Boolean = False
            strName = ""
            If FieldFontEx Is Nothing Then
                bFontEx = False
            Else
                If FieldFontEx.Length > 3 Then bFontEx = True
            End If
            If Not bFontEx Then
                Dim iSprache As Integer = Projekt.AktuelleSprache
                If iSprache > 2 Then iSprache = 2
                strName = Schriftarten(iSprache)
                If (Textparameter(iSprache) And 1) <> 0 Then Stil = FontStyle.Bold
                If (Textparameter(iSprache) And 2) <> 0 Then Stil = Stil Or FontStyle.Italic
                If (Textparameter(iSprache) And 4) <> 0 Then Stil = Stil Or FontStyle.Strikeout
                If (Textparameter(iSprache) And 8) <> 0 Then Stil = Stil Or FontStyle.Underline
                Return New Font(strName, Schriftgrößen(iSprache), Stil)
            End If
            strName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) <> 0 Then Stil = FontStyle.Bold
            If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) <> 0 Then Stil = Stil Or FontStyle.Italic
            If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) <> 0 Then Stil = Stil Or FontStyle.Strikeout
            If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) <> 0 Then Stil = Stil Or FontStyle.Underline
            fNeu = New Font(strName, FieldFontEx(Projekt.AktuelleSprache).Fontsize, Stil)
        Catch ex As Exception
            fNeu = Nothing
        End Try
        Return fNeu
    End Function

    ''' <summary>
    ''' When TouchDownHandled is set, the down was already processed, so this mouse event only
    ''' clears the flag instead of processing the press a second time.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        If TouchDownHandled = False Then
            ProcessDownEvent(e)
        Else
            TouchDownHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the pressed look but does not raise OnAufruf, which comes from OnClick or
    ''' ProcessUpEvent. The status updates run even while the field is locked.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If m_bGesperrt Then Exit Sub

        bMouseDown = False
        Invalidate()

    End Sub

    ''' <summary>
    ''' The down status is recorded even while locked; only the pressed look is suppressed.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(e As MouseEventArgs)

        SetMouseDownStatus()
        If m_bGesperrt Then Exit Sub

        bMouseDown = True : Invalidate()

    End Sub

    ''' <summary>
    ''' Raises OnAufruf only when the release point lies inside the control and IsEnabled is True,
    ''' so moving off the field before releasing cancels the call.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(e As MouseEventArgs)

        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If m_bGesperrt Then Exit Sub

        bMouseDown = False : Invalidate()

        If e.X < 0 OrElse e.Y < 0 OrElse e.X >= Width OrElse e.Y >= Height OrElse Not IsEnabled() Then

            Return

        End If

        RaiseEvent OnAufruf(Me)

    End Sub
    ''' <summary>
    ''' Polls the process word, where bit 0 is the lock bit and bit 1 is the trigger. Bit 0 is
    ''' mirrored into PVWert as 1 or 0 and into m_bGesperrt. Word 2 after word 0 unlocks the field
    ''' and fires OnAufruf via OnClick; word 3 locks it first, so the trigger bit is recorded but
    ''' ignored. Errors are swallowed and leave the previous state.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            If BinAmLayerAktualisieren Then Exit Sub

            Dim BOnline As Boolean
            Dim WordLangsam As Short = CShort(LesePVA(PVADResse))
            Dim Bitoffset As Byte = 0
            BOnline = IsBit16(WordLangsam, Bitoffset)

            PVWert = If(BOnline, 1, 0)

            If ValueIsInvalid_Changed Then
                Me.Invalidate()
            End If

            Dim b As Boolean
            ' Toggling has the same effect as copying BOnline, since this runs only when the two
            ' differ; Invalidate repaints with the other colour set.
            If m_bGesperrt <> BOnline Then

                Invalidate()
                m_bGesperrt = Not m_bGesperrt

            End If

            Bitoffset = 1
            b = IsBit16(WordLangsam, Bitoffset)
            ' Only a change of bit 1 is acted on, and only the change to on fires, so holding the
            ' bit on does not repeat the call.
            If b <> m_bAufruf Then

                m_bAufruf = b
                If m_bInitialized And Not m_bGesperrt And b Then
                    OnClick(Nothing)
                End If

            End If

            m_bInitialized = True

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Draws this control into a bitmap belonging to its parent, so all coordinates are offset by
    ''' Left and Top; controls with Rounded above 0 are skipped. Text is drawn only when the control
    ''' is not transparent. Colours and content are chosen through IndexSetzen rather than by the
    ''' lock state used in OnPaint. On an error, whatever was already drawn remains.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Dim PText As String
        Dim EText As Integer
        Dim gr As Graphics
        Dim Offset As Integer
        Dim FrameColor As Color
        Dim NF As Integer
        Dim XF, YF, B, H As Integer

        Try

            If Rounded > 0 Then Exit Sub

            gr = Graphics.FromImage(m_Bitmap)

            Offset = CInt(IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, PVADResse.Offset))
            If Offset < 0 Then Offset = 1
            NF = 1
            BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
            FrameColor = Vordergrundfarben(IndexSetzen(m_Vordergründe))
            ForeColor = FrameColor

            If Transparent = False Then
                If Effects = 0 Then
                    DrawEffect(gr, Effects, Left, Top, Width, Height, BackColor, BackColor)
                Else
                    DrawEffect(gr, Effects, Left, Top, Width, Height, ForeColor, BackColor)
                End If
            End If

            If AlsSymbol = False Then 'Wenn Textfeld
                If Transparent = False Then
                    PText = ""
                    EText = iFeldtexte(IndexSetzen(m_Texte, 0))
                    PText = GetFieldtext(EText, Projekt.AktuelleSprache + 1)
                    ' The 3D border takes two pixels on each side, so the text box is inset by 2
                    ' and shrunk by 4: a 100 by 30 field gets a 96 by 26 box at (2, 2) before the
                    ' Left and Top offset is added.
                    If Darstellung_3D Then
                        XF = 2
                        YF = 2
                        B = Width - 4
                        H = Height - 4
                    Else
                        XF = 0
                        YF = 0
                        B = Width
                        H = Height
                    End If
                    XF += Left
                    YF += Top

                    ' TextWinkel counts quarter turns, so 1 draws the text at 90 degrees through
                    ' CFont.DrawTextExt; 0 uses word-wrapped horizontal text.
                    If TextWinkel > 0 Then
                        Dim hwnd As IntPtr = IntPtr.Zero
                        hwnd = GetHwnd(fr)

                        CFont.DrawTextExt(gr, hwnd, PText, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, XF, YF, B, H, NF)
                    Else
                        Dim fNeu As Font = HoleSchriftart()
                        DrawStringWordWrapped(gr, PText, XF, YF, B, H, FrameColor, fNeu, NF)
                        fNeu.Dispose()
                    End If
                End If
            Else  'wenn Symbol
                Dim Y1 As Integer = IndexSetzen(m_Symbole)


                If Symbole(Y1) IsNot Nothing Then

                    Dim XY As Integer = 0
                    If m_3DDarstellung Then XY = 2

                    Dim isBitmap As Boolean = True
                    ' Comparing True with each TypeOf result selects the Bitmap branch, then the
                    ' AlphaImaging.IImage branch; a symbol of any other type is not drawn.
                    If isBitmap = (TypeOf Symbole(Y1) Is Bitmap) Then


                        Dim gel As New System.Drawing.Imaging.ImageAttributes
                        Dim SymbolBitmap As Bitmap = Symbole(Y1)

                        ' When the control is transparent, a bitmap with an alpha channel is not
                        ' drawn; otherwise the bitmap is stretched over the inset rectangle.
                        If Transparent = False OrElse BitmapHasAlpha(SymbolBitmap) = False Then

                            gr.DrawImage(SymbolBitmap, New Rectangle(Left + XY, Top + XY, Width - 2 * XY, Height - 2 * XY), 0, 0, SymbolBitmap.Width, SymbolBitmap.Height, GraphicsUnit.Pixel, gel)

                        End If

                        SymbolBitmap = Nothing

                    ElseIf isBitmap = (TypeOf Symbole(Y1) Is AlphaImaging.IImage) Then


                        ' IImage draws to a device context, so the HDC is taken from the Graphics
                        ' and must be released before gr is used again or disposed.
                        Dim handle As System.IntPtr = gr.GetHdc()

                        Dim l As Integer = Left + XY
                        Dim t As Integer = Top + XY
                        Dim r As Integer = l + Width - XY
                        Dim unten As Integer = t + Height - XY

                        Dim targetRect As Rectangle = New Rectangle(Left + XY, Top + XY, Left + Width - XY, Top + Height - XY)

                        Dim ai As AlphaImaging.IImage = Symbole(Y1)

                        If Transparent = False OrElse AlphaImaging.ImageHasAlpha(ai) = False Then

                            ai.Draw(handle, targetRect, Nothing)

                        End If

                        gr.ReleaseHdc(handle)
                        ai = Nothing

                    End If

                End If

            End If
            ' Border style 1 is used for an input field that is not pressed, style 0 otherwise.
            If m_3DDarstellung Then
                If Eingabefeld And (bMouseDown = False) Then
                    Draw3DBorder(gr, Left, Top, Width, Height, 1)
                Else
                    Draw3DBorder(gr, Left, Top, Width, Height, 0)
                End If
            End If

            gr.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Left empty so nothing is painted beneath the buffer; OnPaint copies the whole off-screen
    ''' bitmap over the client area instead.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(pevent As System.Windows.Forms.PaintEventArgs)
    End Sub
    ''' <summary>
    ''' Renders into m_bmpOff and copies the result to the screen in one step. Static locals
    ''' remember Left and Top per instance, and a move, like a resize, sets Neu so a transparent
    ''' control fetches a new background from its form. Colours and symbol are indexed by the lock
    ''' state: 0 when unlocked, 1 when locked.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        Dim grfx As Graphics
        Dim Druckfarbe As Short
        Dim Neu As Boolean = False
        Dim ex As Exception

        If Clear_Active = True Then Return

        If m_Aktualisieren = False Then Exit Sub

        Static LastSystemEreignisX As Integer = Me.Left
        Static LastSystemEreignisY As Integer = Me.Top

        If LastSystemEreignisX <> Me.Left Then

            LastSystemEreignisX = Me.Left
            Neu = True

        End If

        If LastSystemEreignisY <> Me.Top Then

            LastSystemEreignisY = Me.Top
            Neu = True

        End If

        If m_bmpOff Is Nothing Then
            m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
        Else
            ' A size change replaces the buffer; if creating the new Bitmap fails, the exception
            ' is kept in ex and m_bmpOff stays Nothing.
            If Not (m_bmpOff.Width = Me.ClientSize.Width) Or Not (m_bmpOff.Height = Me.ClientSize.Height) Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
                Try
                    m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                Catch ex1 As Exception
                    ex = ex1
                End Try
                Neu = True

            End If

        End If

        If Me.Transparent = True Then
            If Neu = True Then
                Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
            End If
        End If


        grfx = Graphics.FromImage(m_bmpOff)
        Druckfarbe = Convert.ToInt16(m_bGesperrt)
        BackColor = Hintergrundfarben(Druckfarbe)
        ForeColor = Vordergrundfarben(Druckfarbe)

        If Transparent = True AndAlso Hintergrundbild IsNot Nothing Then

            ' Copies the part of the background image that lies under this control, taken at Left
            ' and Top, into the buffer's client area.
            grfx.DrawImage(Hintergrundbild, Me.ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)

        Else
            DrawEffect(Me, grfx)
        End If

        If m_3DDarstellung Then

            If Eingabefeld And (bMouseDown = False) Then
                Draw3DBorder(Me, grfx, 1)
            Else
                Draw3DBorder(Me, grfx, 0)
            End If
        End If

        Dim strText As String
        Dim Ereignis As Integer
        Dim bmpSymbol As Bitmap
        Dim gel As System.Drawing.Imaging.ImageAttributes


        If AlsSymbol = False Then 'Wenn Textfeld

            Ereignis = Me.iFeldtexte(IndexSetzen(m_Texte))
            strText = GetFieldtext(Ereignis, Projekt.AktuelleSprache + 1)

            ' With no text, only the inactive overlay is added before the buffer is shown; the
            ' invalid-value marker and the input frame are not drawn in this case.
            If Len(strText) = 0 Then
                If Me.StatusAdresse.BitAnzahl > 0 Then
                    DrawInactive(grfx)
                End If

                e.Graphics.DrawImage(m_bmpOff, 0, 0)
                grfx.Dispose()
                Exit Sub
            End If

            Dim hwnd As IntPtr = IntPtr.Zero
            hwnd = GetHwnd(Me)

            If Darstellung_3D Then
                Dim X, Y As Integer
                X = 0
                Y = 0
                Dim b, h As Integer
                b = Me.Width
                h = Me.Height

                If TextWinkel > 0 Then

                    If Me.StatusAdresse.BitAnzahl > 0 Then
                        DrawInactive(grfx)
                    End If

                    e.Graphics.DrawImage(m_bmpOff, 0, 0)

                    CFont.DrawTextExt(grfx, hwnd, strText, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, X, Y, b, h, Ausrichtung)
                    grfx.Dispose()
                    Exit Sub
                Else
                    ' Horizontal text uses the full client area in both 3D and flat mode, with
                    ' Ausrichtung as the alignment.
                    Dim fNeu As Font = HoleSchriftart()

                    If Me.StatusAdresse.BitAnzahl > 0 Then
                        DrawInactive(grfx)
                    End If

                    DrawStringWordWrapped(grfx, strText, 0, 0, Width, Height, Vordergrundfarben(Druckfarbe), fNeu, Ausrichtung)

                    fNeu.Dispose()
                End If
            Else
                Dim X, Y As Integer
                X = 2
                Y = 2
                Dim b, h As Integer
                b = Me.Width - 4
                h = Me.Height - 4

                If TextWinkel > 0 Then

                    If Me.StatusAdresse.BitAnzahl > 0 Then
                        DrawInactive(grfx)
                    End If

                    e.Graphics.DrawImage(m_bmpOff, 0, 0)

                    CFont.DrawTextExt(grfx, hwnd, strText, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, X, Y, b, h, Ausrichtung)
                    grfx.Dispose()

                    Exit Sub
                Else
                    Dim f_new As Font = HoleSchriftart()

                    If Me.StatusAdresse.BitAnzahl > 0 Then
                        DrawInactive(grfx)
                    End If

                    DrawStringWordWrapped(grfx, strText, 0, 0, Width, Height, Vordergrundfarben(Druckfarbe), f_new, Ausrichtung)

                    f_new.Dispose()
                End If
            End If
        Else  'wenn Symbol

            ' The symbol is chosen by lock state (index 0 unlocked, 1 locked) and is inset by 2
            ' pixels on each side when 3D display is on.
            If Me.Symbole(Druckfarbe) IsNot Nothing Then

                Dim Z As Integer = 0
                If m_3DDarstellung Then Z = 2

                Dim isBitmap As Boolean = True
                If isBitmap = (TypeOf Me.Symbole(Druckfarbe) Is Bitmap) Then


                    gel = New System.Drawing.Imaging.ImageAttributes
                    bmpSymbol = Me.Symbole(Druckfarbe)

                    grfx.DrawImage(bmpSymbol, New Rectangle(Z, Z, Width - 2 * Z, Height - 2 * Z), 0, 0, bmpSymbol.Width, bmpSymbol.Height, GraphicsUnit.Pixel, gel)

                    bmpSymbol = Nothing

                ElseIf isBitmap = (TypeOf Me.Symbole(Druckfarbe) Is AlphaImaging.IImage) Then


                    Dim ziel As IntPtr = grfx.GetHdc()

                    Dim zielRect As Rectangle
                    zielRect = New System.Drawing.Rectangle(Z, Z, Width - Z, Height - Z)

                    Dim wii As AlphaImaging.IImage = Me.Symbole(Druckfarbe)
                    wii.Draw(ziel, zielRect, Nothing)
                    grfx.ReleaseHdc(ziel)

                    wii = Nothing

                End If

            End If

            ' The border is drawn again after the symbol so that the symbol does not cover it.
            If m_3DDarstellung Then
                If Eingabefeld And (bMouseDown = False) Then
                    Draw3DBorder(Me, grfx, 1)
                Else
                    Draw3DBorder(Me, grfx, 0)
                End If
            End If

        End If


        ' Final overlays are drawn in this order: the inactive status, the invalid-value marker,
        ' then the input frame, which is hidden while the field is pressed.
        If Me.StatusAdresse.BitAnzahl > 0 Then
            DrawInactive(grfx)
        End If

        If ValueIsInvalid() Then

            DrawInvalidOnlineValue(grfx, Width, Height, ForeColor)

        End If

        If IsCurrentInputField() AndAlso (bMouseDown = False) Then

            DrawInputFrame(grfx, Width, Height)

        End If

        e.Graphics.DrawImage(m_bmpOff, 0, 0)
        grfx.Dispose()

    End Sub

    ''' <summary>
    ''' Routes through OnClick so that programmatic calls also pass the lock and touch checks.
    ''' </summary>
    Public Overrides Sub RaiseOnClick()

        Me.OnClick(Nothing)

    End Sub

    ''' <summary>
    ''' m_bmpOff is set to Nothing after disposal, so a second Dispose call skips it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        DeleteRegion(Me, RGN)
        MyBase.Dispose(disposing)
    End Sub
End Class
