' Shows an ASCII text that is read from a process variable, and redraws only when the text or its
' validity changes. Aktualisieren builds the text from one of two sources. Array-typed variables
' take two characters from each integer in the shared ht_ARRAY table; any other variable is read
' through LeseASCII. OnPaint draws the background, an optional 3D border, the text (masked in
' AnzeigeModus 1) and the status overlays into an off-screen bitmap, then copies that bitmap to
' the screen. PaintParent draws the same look into a caller's bitmap at the control's position. On
' input fields, a release inside the bounds records a click, and Aktualisieren raises it later
' once no mouse button is held.
Imports System.ComponentModel
Imports System.Drawing.Imaging

Public Class CASCIIZeichenkette
    Inherits CSteuerelement

    ''' <summary>
    ''' True between a press and a release on an input field. While true, the border is drawn with
    ''' style 0 instead of 1 and the input frame is not drawn.
    ''' </summary>
    Private bMouseDown As Boolean
    'Memebervariablen
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Three font parameter words, one per language index 0 to 2. Bits 1, 2, 4 and 8 select bold,
    ''' italic, strikeout and underline.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftart As String
    Private m_Schriftgröße As Integer
    Private m_Hintergrund As Color
    Private m_Vordergrund As Color
    ''' <summary>
    ''' Text from the last Aktualisieren that found a change. It starts empty, so Text_MDB and
    ''' TextProtokoll return blanks before the first refresh.
    ''' </summary>
    Private m_ascii As String = String.Empty
    ''' <summary>
    ''' 0 means left, 1 centered and 2 right, as the TextProtokoll cases show. The value is also
    ''' passed to the text drawing routines.
    ''' </summary>
    Private m_iAusrichtung As Integer
    ''' <summary>
    ''' Off-screen paint buffer. OnPaint recreates it whenever the client size changes, and Dispose
    ''' frees it.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    ''' <summary>
    ''' When set to 1, OnPaint draws one asterisk per character instead of the text.
    ''' </summary>
    Private m_AnzeigeModus As Integer = 0

    Private m_touchClicked As Boolean = False

    Public Property TouchClicked() As Boolean
        Get
            Return m_touchClicked
        End Get
        Set(ByVal value As Boolean)
            m_touchClicked = value
        End Set
    End Property


    ''' <summary>
    ''' ProcessUpEvent sets this flag and stores the event arguments; Aktualisieren raises the click
    ''' and clears the flag.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    Private m_mouseEventArgs As MouseEventArgs

    ''' <summary>
    ''' Start index into the integer array for array-typed variables.
    ''' </summary>
    Private pr_Offset_Array As Integer = 0


    ''' <summary>
    ''' Keeps only characters whose Asc code lies from 30 to 255, turns every other character into a
    ''' space, then trims. Example: Chr(10) &amp; "AB" becomes " AB", which is returned as "AB".
    ''' </summary>
    Public ReadOnly Property Text_MDB() As String
        Get
            Dim sichtbarerText As String = ""
            For i As Integer = 1 To m_ascii.Length
                Dim hex As Integer = Asc(Mid(m_ascii, i, 1))
                If hex > 29 And hex < 256 Then

                    sichtbarerText &= Mid(m_ascii, i, 1)
                Else
                    sichtbarerText &= " "
                End If
            Next
            Return sichtbarerText.Trim
        End Get
    End Property


    Public ReadOnly Property TextProtokoll() As String
        Get

            ' The field width is the bit count divided by 8. CType rounds a fractional quotient
            ' half to even, so 12 bits give 2 characters.
            Dim anzahl As Integer = CType((PVADResse.BitAnzahl / 8), Integer)
            Select Case m_iAusrichtung
                Case 0 'Linksbündig
                    Return Strings.Left(m_ascii & Space(anzahl), anzahl)
                Case 1 'Zentriert
                    ' l is the padding still needed. Odd padding rounds each half the same way,
                    ' then the result is cut to width. Example: width 7 and "ABCD" give l = 3, and
                    ' 1.5 rounds to 2 per side, so "  ABCD  " is cut to "  ABCD ".
                    Dim l As Integer = anzahl - m_ascii.Length
                    If l > 0 Then
                        Return Strings.Left(Space(CType((l / 2), Integer)) & m_ascii & Space(CType((l / 2), Integer)), anzahl)
                    Else
                        Return Strings.Left(m_ascii & Space(anzahl), anzahl)
                    End If
                Case 2 'Rechtsbündig
                    ' Text longer than the width keeps its rightmost characters in this case; the
                    ' other cases keep the leftmost.
                    Return Strings.Right(Space(anzahl) & m_ascii, anzahl)
            End Select
            ' An alignment outside 0 to 2 yields an empty string.
            Return ""
        End Get
    End Property

    Public Property Textparameter() As Integer()
        Get
            Return Me.m_TextParameter
        End Get
        Set(ByVal Value As Integer())
            Me.m_TextParameter = Value
        End Set
    End Property

    Public Property Hintergrundfarbe() As Color
        Get
            Return m_Hintergrund
        End Get
        Set(ByVal Value As Color)
            m_Hintergrund = Value
        End Set
    End Property

    Public Property Vordergrundfarbe() As Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal Value As Color)
            m_Vordergrund = Value
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Schriftgröße() As Integer
        Get
            Return m_Schriftgröße
        End Get
        Set(ByVal Value As Integer)
            m_Schriftgröße = Value
        End Set
    End Property

    Public Property Schriftart() As String
        Get
            Return m_Schriftart
        End Get
        Set(ByVal Value As String)
            m_Schriftart = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Ausrichtung() As String
        Get
            Return m_iAusrichtung.ToString()
        End Get
        Set(ByVal Value As String)
            ' A non-numeric value makes Convert.ToInt32 throw, and this setter does not catch it.
            m_iAusrichtung = Convert.ToInt32(Value)
            Me.Invalidate()
        End Set
    End Property

    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            ' FieldFontEx with more than three entries is indexed by the raw language number.
            ' Otherwise Textparameter is used, with the language capped at 2 so it never exceeds
            ' the three-element array.
            Dim bExtended = False
            If FieldFontEx Is Nothing Then
                bExtended = False
            ElseIf FieldFontEx.Length > 3 Then
                bExtended = True
            End If

            If bExtended = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                Return Textparameter(lang)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property

    ''' <summary>
    ''' Picks the font parameter word the same way as GetFontStyleInteger, then maps its low four
    ''' bits to FontStyle flags. Example: 5 gives Bold or Strikeout.
    ''' </summary>
    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            Dim bExtended = False
            If FieldFontEx Is Nothing Then
                bExtended = False
            ElseIf FieldFontEx.Length > 3 Then
                bExtended = True
            End If

            Dim FontParam As Integer
            If bExtended = False Then
                Dim lang As Integer = Projekt.AktuelleSprache
                If lang > 2 Then lang = 2
                FontParam = Textparameter(lang)
            Else
                FontParam = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

            Dim s_Style As FontStyle
            If (FontParam And &H1) Then s_Style = s_Style Or FontStyle.Bold
            If (FontParam And &H2) Then s_Style = s_Style Or FontStyle.Italic
            If (FontParam And &H4) Then s_Style = s_Style Or FontStyle.Strikeout
            If (FontParam And &H8) Then s_Style = s_Style Or FontStyle.Underline
            Return s_Style

        End Get
    End Property

    Public Property AnzeigeModus() As Integer
        Get
            Return m_AnzeigeModus
        End Get
        Set(ByVal value As Integer)
            m_AnzeigeModus = value
        End Set
    End Property

    Public Sub New()
        MyBase.new()
    End Sub

    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array
        End Get
        Set(ByVal Value As Integer)
            ' Negative indices are clamped to 0; there is no upper limit here, because
            ' Aktualisieren clamps to the array end.
            If (Value < 0) Then Value = 0
            pr_Offset_Array = Value
        End Set
    End Property



    Public Overrides Sub Aktualisieren()
        Try
            ' The deferred click fires only after every mouse button is up, so a press that is
            ' still held keeps it pending for a later refresh.
            If m_callOnClick Then
                If Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If
            End If
            ' This local shadows the field. The new text is built here and compared against the
            ' field below.
            Dim m_ascii As String = ""
            Dim isArray As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then isArray = True
            If (isArray) Then
                ' The key is the group and the variable number, each padded to three digits.
                ' Example: GR 5 and PV 12 give "005012". A missing key leaves the text unchanged.
                Dim zeilenindex As String = Format(PVADResse.GR, "000") & Format(PVADResse.PV, "000")
                If ht_ARRAY.ContainsKey(zeilenindex) Then
                    Dim tmp_ht_ARRAY_Content_Structure As New ht_ARRAY_Content_Structure
                    tmp_ht_ARRAY_Content_Structure = DirectCast(ht_ARRAY(zeilenindex), ht_ARRAY_Content_Structure)

                    Dim offset_array As Integer = 0
                    offset_array = ArrayItem

                    Dim res As Byte() = New Byte(2) {}

                    ' Each integer supplies two characters, so BitAnzahl \ 16 integers are read
                    ' from ArrayItem on. Example: 64 bits read four integers. An index past the
                    ' end is clamped, so the last element repeats.
                    For i = 0 To PVADResse.BitAnzahl \ 16 - 1
                        offset_array = ArrayItem + i
                        If (offset_array > tmp_ht_ARRAY_Content_Structure.INT_ARRAY.Length - 1) Then offset_array = tmp_ht_ARRAY_Content_Structure.INT_ARRAY.Length - 1

                        Dim Integer_Wert As Integer = 0
                        Integer_Wert = tmp_ht_ARRAY_Content_Structure.INT_ARRAY(offset_array)
                        ' res(0) is the low-order byte on little-endian machines. A zero byte is
                        ' shown as a space.
                        res = BitConverter.GetBytes(Integer_Wert)

                        Dim character01 As Char = Chr(res(0))
                        If res(0) = 0 Then character01 = " "c

                        Dim character02 As Char = Chr(res(1))
                        If res(1) = 0 Then character02 = " "c

                        Dim kopplung As Integer
                        kopplung = VDF(PVADResse.GR, PVADResse.PV).Kopplung
                        ' For a coupled variable, a channel backup value of 57 or 78 swaps the two
                        ' characters of each integer.
                        If kopplung > 0 Then
                            Dim wert As Short = Projekt.KanalBackup(kopplung - 1, 0)
                            If wert = 57 OrElse wert = 78 Then
                                Dim tmpChar As Char
                                tmpChar = character01
                                character01 = character02
                                character02 = tmpChar
                            End If
                        End If

                        ' Without a swap, the second byte's character is appended first. Example:
                        ' &H4142 gives res(0) = &H42 and res(1) = &H41, so "AB" is appended; with
                        ' a swap it becomes "BA".
                        If character01 <> Chr(0) Then m_ascii &= character02
                        If character02 <> Chr(0) Then m_ascii &= character01
                    Next

                Else
                    Exit Sub
                End If



            Else
                m_ascii = LeseASCII(PVADResse, -1, True)
            End If


            ' A change in validity forces a repaint even when the text stays the same.
            If (ValueIsInvalid_Changed) Then Invalidate()
            ' The comparison is trimmed, so a change only in leading or trailing whitespace
            ' updates neither the field nor Text.
            If m_ascii.Trim <> Me.m_ascii.Trim Then
                Me.m_ascii = m_ascii
                Me.Text = m_ascii

                ' The new text is stored either way; only the repaint is skipped in this case.
                If BinAmLayerAktualisieren = True Then Exit Sub
                Me.Invalidate()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A down event already handled by touch is skipped once. Clearing the flag lets the next
        ' mouse down be processed.
        If Not TouchDownHandled Then
            ProcessDownEvent(e)
        Else
            TouchDownHandled = False
        End If
    End Sub

    ''' <summary>
    ''' This only ends the pressed look; clicks are recorded only through ProcessUpEvent.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)

        SetMouseUpStatus()
        If Eingabefeld Then
            bMouseDown = False
            Invalidate()
        End If
    End Sub

    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseDownStatus()

        ' Every new press clears TouchClicked.
        m_touchClicked = False

        If Eingabefeld Then
            bMouseDown = True
            Invalidate()
        End If
    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)

        SetMouseUpStatus()

        If Eingabefeld Then
            If bMouseDown Then
                bMouseDown = False
                Invalidate()

                ' A release outside the control or while it is disabled leaves m_callOnClick
                ' unset, so no click follows. The stored arguments carry a click count and delta
                ' of 0.
                If ((e.X >= 0)) AndAlso ((e.Y >= 0)) AndAlso ((e.X < Width)) AndAlso ((e.Y < Height)) AndAlso IsEnabled() Then
                    m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                    m_callOnClick = True
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws into a shared bitmap using Left and Top as the origin. Rounded controls draw nothing.
    ''' Transparent ones skip the background and text but keep the 3D border.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
        Try

            If Rounded > 0 Then Exit Sub
            Dim m_grafics As Graphics

            m_grafics = Graphics.FromImage(m_Bitmap)

            Me.ForeColor = Vordergrundfarbe
            Me.BackColor = Hintergrundfarbe

            If Me.Transparent Then

            Else
                ' With no effect, the back color is passed as both colors.
                If Effects = FieldEffect.None Then
                    DrawEffect(m_grafics, Effects, Left, Top, Width, Height, Me.BackColor, Me.BackColor)
                Else
                    DrawEffect(m_grafics, Effects, Left, Top, Width, Height, Me.ForeColor, Me.BackColor)
                End If
            End If

            If m_3DDarstellung Then
                ' Style 1 is used for an idle input field; style 0 is used while pressed or for
                ' non-input fields.
                If Eingabefeld And bMouseDown = False Then
                    Draw3DBorder(m_grafics, Left, Top, Width, Height, 1)
                Else
                    Draw3DBorder(m_grafics, Left, Top, Width, Height, 0)
                End If
            End If

            If Not Me.Transparent Then
                Dim sText As String = m_ascii


                ' Empty text is replaced by one space before drawing.
                If Len(sText) < 1 Then sText = " "

                Dim myfont As Font
                myfont = Me.HoleSchriftart()

                Dim rw, rh As Integer
                Dim rx, ry As Integer
                ' A 3D border takes 2 pixels on each side, so the text rectangle shrinks by 4 in
                ' width and height.
                If Darstellung_3D = False Then
                    rx = 0
                    ry = 0

                    rw = Width
                    rh = Height
                Else
                    rx = 2
                    ry = 2

                    rw = Width - 4
                    rh = Height - 4
                End If

                ' Right-aligned text gets 2 more pixels of margin from the right edge.
                If m_iAusrichtung = 2 Then
                    rw = rw - 2
                End If

                ' TextWinkel counts quarter turns; for example, 1 draws at 90 degrees.
                If (Me.TextWinkel > 0) Then
                    Dim hwnd As IntPtr = IntPtr.Zero
                    hwnd = GetHwnd(fr)
                    If Me.StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_grafics)
                    CFont.DrawTextExt(m_grafics, hwnd, sText, Schriftart, Schriftgröße, GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, rx + Me.Left, ry + Me.Top, rw, rh, m_iAusrichtung)
                    myfont.Dispose()
                Else
                    If Me.StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_grafics)
                    DrawStringWordWrapped(m_grafics, sText, rx + Me.Left, ry + Me.Top, rw, rh, Me.ForeColor, myfont, m_iAusrichtung)
                    myfont.Dispose()
                End If
            End If
            m_grafics.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Left empty so the default erase does not paint over the control. The whole surface is
    ''' covered by the bitmap copied in OnPaint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try

            ' No painting happens while a clear is active or when m_Aktualisieren is off.
            If Clear_Active Then Exit Sub
            If m_Aktualisieren = False Then Exit Sub

            Dim repaintParent As Boolean = False

            ' Static locals keep the last position between calls. A move sets repaintParent so a
            ' transparent control fetches its background again.
            Static LastLeft As Integer = Left
            Static LastTop As Integer = Top

            Dim lLeft As Integer = Left
            Dim lTop As Integer = Top
            If LastLeft <> lLeft Then
                LastLeft = lLeft
                repaintParent = True
            End If

            If LastTop <> lTop Then
                LastTop = lTop
                repaintParent = True
            End If

            ' The first buffer uses Width and Height; later ones follow ClientSize. If allocation
            ' fails, the buffer stays Nothing, and Graphics.FromImage then throws into the outer
            ' Catch, so nothing is painted.
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Width, Height, PixelFormat.Format32bppRgb)
            Else

                If Not ((m_bmpOff.Width = ClientSize.Width) And (m_bmpOff.Height = ClientSize.Height)) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing

                    Try
                        m_bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, PixelFormat.Format32bppRgb)
                    Catch ex As Exception 'out of memory
                    End Try
                    repaintParent = True
                End If

            End If

            Using m_grafics As Graphics = Graphics.FromImage(m_bmpOff)

            If Me.Transparent Then
                If repaintParent Then
                    ' The form's background is fetched only after a move or resize, not on every
                    ' paint.
                    Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If

            Me.ForeColor = Vordergrundfarbe
            Me.BackColor = Hintergrundfarbe

            If Me.Transparent Then
                If Not (Me.Hintergrundbild Is Nothing) Then
                    ' The source rectangle is the control's own bounds inside the form background.
                    m_grafics.DrawImage(Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
                End If
            Else
                DrawEffect(Me, m_grafics)
            End If

            If m_3DDarstellung Then
                If Eingabefeld And bMouseDown = False Then
                    Draw3DBorder(Me, m_grafics, 1)
                Else
                    Draw3DBorder(Me, m_grafics, 0)
                End If
            End If

            Dim sText As String = m_ascii

            If Len(sText) < 1 Then sText = " "

            ' Example: "1234" is drawn as "****".
            If AnzeigeModus = 1 Then
                Dim temp As String = ""
                For i As Integer = 1 To sText.Length
                    temp &= "*"
                Next
                sText = temp
            End If

            Dim myfont As Font
            myfont = Me.HoleSchriftart()
            ' Falls back to a fixed font family with the same size and style bits.
            If myfont Is Nothing Then
                myfont = Me.HoleErsatzSchriftart()
            End If

            Dim x, y, w, h As Integer
            If Not Me.Darstellung_3D Then
                x = 0
                y = 0
                w = Me.Width
                h = Me.Height
            Else
                x = 2
                y = 2
                w = Me.Width - 4
                h = Me.Height - 4
            End If

            If m_iAusrichtung = 2 Then
                w = w - 2
            End If

            If Me.TextWinkel > 0 Then

                If Me.StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_grafics)
                If ValueIsInvalid() Then DrawInvalidOnlineValue(m_grafics, Me.Width, Me.Height, Me.ForeColor)
                If Me.IsCurrentInputField() AndAlso Not bMouseDown Then DrawInputFrame(m_grafics, Me.Width, Me.Height)
                e.Graphics.DrawImage(m_bmpOff, 0, 0)

                Dim hwnd As IntPtr = IntPtr.Zero
                hwnd = GetHwnd(Me)
                CFont.DrawTextExt(m_grafics, hwnd, sText, Schriftart, Schriftgröße, GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, x, y, w, h, m_iAusrichtung)
                If Not myfont Is Nothing Then myfont.Dispose()
            Else
                ' The text is drawn before the inactive, invalid and input-frame overlays so they
                ' lie on top. Then the finished buffer is copied in one DrawImage.
                DrawStringWordWrapped(m_grafics, sText, x, y, w, h, Me.ForeColor, myfont, m_iAusrichtung)
                If Not myfont Is Nothing Then myfont.Dispose()

                If Me.StatusAdresse.BitAnzahl > 0 Then DrawInactive(m_grafics)
                If ValueIsInvalid() Then DrawInvalidOnlineValue(m_grafics, Me.Width, Me.Height, Me.ForeColor)
                If Me.IsCurrentInputField() AndAlso Not bMouseDown Then DrawInputFrame(m_grafics, Me.Width, Me.Height)
                e.Graphics.DrawImage(m_bmpOff, 0, 0)
            End If
            End Using
        Catch exi As Exception
            Dim x As Exception = exi
        End Try
    End Sub

    ''' <summary>
    ''' Always uses Textparameter(0), whatever the current language, unlike GetFontStyle.
    ''' </summary>
    Private Function HoleSchriftart() As Font

        Dim s_Style As FontStyle
        If (Me.Textparameter(0) And &H1) Then s_Style = s_Style Or FontStyle.Bold
        If (Me.Textparameter(0) And &H2) Then s_Style = s_Style Or FontStyle.Italic
        If (Me.Textparameter(0) And &H4) Then s_Style = s_Style Or FontStyle.Strikeout
        If (Me.Textparameter(0) And &H8) Then s_Style = s_Style Or FontStyle.Underline

        Return New Font(Me.Schriftart, Me.Schriftgröße, s_Style)
    End Function

    Public Function HoleErsatzSchriftart() As Font
        ' The same size and language-indexed style as GetFontStyle, but with a fixed family.
        Dim SchriftartErsatz As String = "Microsoft Sans Serif"

        Dim s_Style As FontStyle
        Dim lang As Integer = Projekt.AktuelleSprache
        If lang > 2 Then lang = 2
        If (Me.Textparameter(lang) And &H1) Then s_Style = s_Style Or FontStyle.Bold
        If (Me.Textparameter(lang) And &H2) Then s_Style = s_Style Or FontStyle.Italic
        If (Me.Textparameter(lang) And &H4) Then s_Style = s_Style Or FontStyle.Strikeout
        If (Me.Textparameter(lang) And &H8) Then s_Style = s_Style Or FontStyle.Underline
        Return New Font(SchriftartErsatz, Me.Schriftgröße, s_Style)
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If

        ' The bitmap and region are released before the base class disposes.
        DeleteRegion(Me, RGN)
        MyBase.Dispose(disposing)
    End Sub

End Class
