' Shows a numeric process value as a two-part time text such as "12:34", splitting it by 60 or by
' 100 depending on a flag in text parameter 0. Aktualisieren reads the value and its min and max
' limits through [Global].LesePVA and clamps the value. It then formats it with FormatiereWert
' into the cached string returned by Text, and invalidates only when something changed. OnPaint
' draws on the control itself and PaintParent draws into a bitmap at the control's Left and Top:
' background, optional 3D border, then the text, either rotated through CFont.DrawTextExt or with
' a font from HoleSchriftart or its fixed-family fallback HoleersatzSchriftart. A mouse release
' inside an enabled input field only arms a pending click, which Aktualisieren raises later once
' no mouse button is held.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports CALROZO.ModGlobal
Imports CALROZO.ModAPIWrapper
Imports CALROZO.ModRegion

Public Class CZeit
    Inherits CSteuerelement

    ''' <summary>
    ''' True between a press handled by ProcessDownEvent and the next release; while set, OnPaint
    ''' draws the 3D border in style 0 and leaves out the input frame.
    ''' </summary>
    Private bMouseDown As Boolean
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' Three registers, indices 0 to 2; the font code reads the low four bits of entry 0 as bold,
    ''' italic, strikeout and underline, and bit number 7 of entry 0 picks the divider.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    ''' <summary>
    ''' Four entries each for names and sizes; the font getters in this class read only entry 0.
    ''' </summary>
    Private m_Schriftarten(3) As String
    Private m_Schriftgrößen(3) As Integer
    Private m_Hintergrund As Color
    Private m_Vordergrund As Color
    ''' <summary>
    ''' Limits from the last poll, compared only inside Aktualisieren to decide whether a repaint is
    ''' needed.
    ''' </summary>
    Private m_MinWert As Short
    Private m_MaxWert As Short
    ''' <summary>
    ''' Divider between the two parts of the time text, 60 or 100. It stays 0 until Textparameter is
    ''' first set, and in that case FormatiereWert's division throws and it returns "--:--".
    ''' </summary>
    Private m_iTeiler As Short
    ''' <summary>
    ''' Last string built by FormatiereWert and returned by Text; empty until the first successful
    ''' format.
    ''' </summary>
    Private m_strZeit As String = String.Empty
    Private m_bmpOff As Bitmap = Nothing ' Bitmap for drawing control
    ''' <summary>
    ''' Set by ProcessUpEvent for a release inside the control; Aktualisieren raises the click and
    ''' clears the flag once all mouse buttons are up.
    ''' </summary>
    Private m_callOnClick As Boolean = False
    ''' <summary>
    ''' Button and position of that release, handed to OnClick when the pending click fires.
    ''' </summary>
    Private m_mouseEventArgs As MouseEventArgs

    ''' <summary>
    ''' Shadows the base Text so callers get the formatted time; it only changes when FormatiereWert
    ''' succeeds.
    ''' </summary>
    Public Shadows ReadOnly Property Text() As String
        Get
            Text = m_strZeit
        End Get
    End Property

    ''' <summary>
    ''' Either 60 or 100 once Textparameter has been set; FormatiereWert compares it with 100 to
    ''' treat negative values as invalid.
    ''' </summary>
    Public ReadOnly Property Teilung() As Integer
        Get
            Teilung = m_iTeiler
        End Get
    End Property

    '***** Aufzählung der Parameterregister *****

    ' Textparameter
    Default Public Property Textparameter(ByVal Index As Integer) As Integer
        Get
            Textparameter = m_TextParameter(Index)
        End Get
        Set(ByVal Value As Integer)
            ' Writing any index recomputes the divider from entry 0 alone, so only the latest
            ' value of entry 0 matters. An index outside 0 to 2 throws here before the divider is
            ' touched.
            m_TextParameter(Index) = Value
            Dim Parameter As Short = CShort(m_TextParameter(0))
            Dim BitNummer As Byte = 7
            If [Global].IsBit16(Parameter, BitNummer) = True Then
                m_iTeiler = 100
            Else
                m_iTeiler = 60
            End If
        End Set
    End Property

    ''' <summary>
    ''' Neither colour setter repaints, so a new colour shows only after the next Invalidate.
    ''' PaintParent copies both colours into ForeColor and BackColor, while OnPaint copies only the
    ''' background.
    ''' </summary>
    Public Property Hintergrundfarbe() As Color
        Get
            Hintergrundfarbe = m_Hintergrund
        End Get
        Set(ByVal Value As Color)
            m_Hintergrund = Value
        End Set
    End Property

    Public Property Vordergrundfarbe() As Color
        Get
            Vordergrundfarbe = m_Vordergrund
        End Get
        Set(ByVal Value As Color)
            m_Vordergrund = Value
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Darstellung_3D = m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes Projekt.AktuelleSprache directly, so setting it on one control changes the
    ''' value every other reader of Projekt sees.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Sprache = Projekt.AktuelleSprache
        End Get
        Set(ByVal Value As Integer)
            Projekt.AktuelleSprache = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored array itself, so changing an element from outside changes this
    ''' control's font size without a repaint.
    ''' </summary>
    Public Property Schriftgrößen() As Integer()
        Get
            Schriftgrößen = m_Schriftgrößen
        End Get
        Set(ByVal Value As Integer())
            m_Schriftgrößen = Value
        End Set
    End Property

    Public Property Schriftarten() As String()
        Get
            Schriftarten = m_Schriftarten
        End Get
        Set(ByVal Value As String())
            m_Schriftarten = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When FieldFontEx holds more than three entries, the name comes from glbFieldFontList,
    ''' indexed by FieldFontEx(0).FontNR. When it is Nothing or holds three or fewer, the name is
    ''' entry 0 of Schriftarten.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Dim FontName As String

            Dim OldStyle As Boolean = False

            FontName = ""
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If

            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                ' idx is set to 0 after the clamp, so entry 0 is read whatever the current
                ' language is.
                idx = 0
                FontName = Schriftarten(idx)
            Else
                FontName = glbFieldFontList(Me.FieldFontEx(0).FontNR)
            End If

            GetFontName = FontName
        End Get

    End Property

    ''' <summary>
    ''' Returns the raw register rather than a FontStyle, either Textparameter(0) or
    ''' FieldFontEx(0).FontParameter, so bits beyond the four style bits come along unchanged.
    ''' </summary>
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim OldStyle As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If

            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                idx = 0
                GetFontStyleInteger = Textparameter(idx)

            Else
                GetFontStyleInteger = Me.FieldFontEx(0).FontParameter
            End If
        End Get

    End Property

    Public ReadOnly Property GetFontStyle() As System.Drawing.FontStyle
        Get
            Dim FontStyle As System.Drawing.FontStyle
            Dim Param As Integer

            Dim OldStyle As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If


            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                idx = 0
                Param = Textparameter(idx)

            Else
                Param = Me.FieldFontEx(0).FontParameter
            End If

            ' Bits map as 1 bold, 2 italic, 4 strikeout and 8 underline. For example, Param 5
            ' gives Bold Or Strikeout, and Param 0 leaves the style Regular.
            If Param And 1 Then
                FontStyle = FontStyle.Bold
            End If
            If Param And 2 Then
                FontStyle = FontStyle Or FontStyle.Italic
            End If
            If Param And 4 Then
                FontStyle = FontStyle Or FontStyle.Strikeout
            End If
            If Param And 8 Then
                FontStyle = FontStyle Or FontStyle.Underline
            End If

            GetFontStyle = FontStyle
        End Get

    End Property

    ''' <summary>
    ''' Takes the size from the same source as GetFontName: FieldFontEx(0).Fontsize when FieldFontEx
    ''' has more than three entries, otherwise Schriftgrößen(0).
    ''' </summary>
    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim FontSize As Integer
            Dim OldStyle As Boolean = False
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If

            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                idx = 0
                FontSize = Schriftgrößen(idx)
            Else
                FontSize = Me.FieldFontEx(0).Fontsize
            End If

            Return FontSize
        End Get

    End Property

    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim Color As System.Drawing.Color
            Dim myIntBytes As Byte()
            Dim Zahl1 As Integer
            Dim myIntBytesConverted As Byte()
            Color = Me.Vordergrundfarbe
            Zahl1 = Color.ToArgb
            ' On a little-endian machine the bytes come out as blue, green, red, alpha. Reordering
            ' them to red, green, blue, 0 puts red in the low byte and drops alpha. Example: pure
            ' red, ARGB &HFFFF0000, gives bytes 00 00 FF FF and a result of 255.
            myIntBytes = System.BitConverter.GetBytes(Zahl1)
            myIntBytes(3) = 0

            myIntBytesConverted = New Byte() {myIntBytes(2), myIntBytes(1), myIntBytes(0), 0}
            GetForeColor = System.BitConverter.ToInt32(myIntBytesConverted, 0)

        End Get

    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a new Font that the caller must dispose. Any exception while building it returns
    ''' Nothing, and both paint paths then try HoleersatzSchriftart.
    ''' </summary>
    Public Function HoleSchriftart() As System.Drawing.Font
        Dim neueSchriftart As System.Drawing.Font
        ' Starts as Regular (0); each set bit ORs in one more style.
        Dim FontStyle As System.Drawing.FontStyle
        Try
            Dim FontName As String

            Dim OldStyle As Boolean = False
            FontName = ""
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If

            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                idx = 0
                FontName = Schriftarten(idx)

                If Me.Textparameter(idx) And 1 Then
                    FontStyle = FontStyle.Bold
                End If
                If Me.Textparameter(idx) And 2 Then
                    FontStyle = FontStyle Or FontStyle.Italic
                End If
                If Me.Textparameter(idx) And 4 Then
                    FontStyle = FontStyle Or FontStyle.Strikeout
                End If
                If Me.Textparameter(idx) And 8 Then
                    FontStyle = FontStyle Or FontStyle.Underline
                End If
                neueSchriftart = New Font(FontName, Me.Schriftgrößen(idx), FontStyle)
            Else
                FontName = glbFieldFontList(Me.FieldFontEx(0).FontNR)

                If Me.FieldFontEx(0).FontParameter And 1 Then
                    FontStyle = FontStyle.Bold
                End If
                If Me.FieldFontEx(0).FontParameter And 2 Then
                    FontStyle = FontStyle Or FontStyle.Italic
                End If
                If Me.FieldFontEx(0).FontParameter And 4 Then
                    FontStyle = FontStyle Or FontStyle.Strikeout
                End If
                If Me.FieldFontEx(0).FontParameter And 8 Then
                    FontStyle = FontStyle Or FontStyle.Underline
                End If

                neueSchriftart = New Font(FontName, Me.FieldFontEx(0).Fontsize, FontStyle)
            End If

        Catch
            neueSchriftart = Nothing
        End Try
        Return neueSchriftart
    End Function

    ''' <summary>
    ''' Uses the same style and size choice as HoleSchriftart but fixes the family to Microsoft Sans
    ''' Serif. It also returns Nothing when building the font throws.
    ''' </summary>
    Public Function HoleersatzSchriftart() As System.Drawing.Font
        Dim neueSchriftart As System.Drawing.Font
        Dim FontStyle As System.Drawing.FontStyle
        Try
            Dim FontName As String

            Dim OldStyle As Boolean = False
            FontName = "Microsoft Sans Serif"
            If Me.FieldFontEx Is Nothing Then
                OldStyle = False
            Else
                If Me.FieldFontEx.Length > 3 Then
                    OldStyle = True
                Else
                    OldStyle = False
                End If
            End If

            If OldStyle = False Then
                Dim idx As Integer
                idx = Projekt.AktuelleSprache
                If idx > 2 Then idx = 2
                idx = 0

                If Me.Textparameter(idx) And 1 Then
                    FontStyle = FontStyle.Bold
                End If
                If Me.Textparameter(idx) And 2 Then
                    FontStyle = FontStyle Or FontStyle.Italic
                End If
                If Me.Textparameter(idx) And 4 Then
                    FontStyle = FontStyle Or FontStyle.Strikeout
                End If
                If Me.Textparameter(idx) And 8 Then
                    FontStyle = FontStyle Or FontStyle.Underline
                End If
                neueSchriftart = New Font(FontName, Me.Schriftgrößen(idx), FontStyle)
            Else
                If Me.FieldFontEx(0).FontParameter And 1 Then
                    FontStyle = FontStyle.Bold
                End If
                If Me.FieldFontEx(0).FontParameter And 2 Then
                    FontStyle = FontStyle Or FontStyle.Italic
                End If
                If Me.FieldFontEx(0).FontParameter And 4 Then
                    FontStyle = FontStyle Or FontStyle.Strikeout
                End If
                If Me.FieldFontEx(0).FontParameter And 8 Then
                    FontStyle = FontStyle Or FontStyle.Underline
                End If

                neueSchriftart = New Font(FontName, Me.FieldFontEx(0).Fontsize, FontStyle)
            End If

        Catch
            neueSchriftart = Nothing
        End Try
        Return neueSchriftart
    End Function


    ''' <summary>
    ''' Splits PVWert by the divider into an integer quotient and a remainder, padding each to at
    ''' least two digits and the quotient to three once it exceeds 99. With 60, 754 gives "12:34"
    ''' and 6000 gives "100:00"; with 100, 754 gives "07:54". Any exception returns "--:--" and
    ''' leaves m_strZeit unchanged.
    ''' </summary>
    Public Function FormatiereWert() As String
        Try
            ' wenn Teilung 100 Sekunden und Wert kleiner 0 dann ungültiger Wert
            If Me.Teilung = 100 AndAlso Me.PVWert < 0 Then
                Return "--:--"
            End If

            ' Both parts are converted to Short, so a quotient outside the Short range throws and
            ' ends in the "--:--" branch.
            Dim S1 As Short = CType(Me.PVWert \ m_iTeiler, Short)
            Dim S2 As Short = CType(Me.PVWert Mod m_iTeiler, Short)
            Dim Str As String

            If S1 > 99 Then
                Str = S1.ToString("D3")
            Else
                Str = S1.ToString("D2")
            End If
            Str += ":"

            ' For negative values VB's Mod returns a negative remainder. The sign is shown on
            ' the first part, or put in front when that part is zero, so only its magnitude is
            ' shown. Example: -125 with 60 gives "-02:05".
            If S2 < 0 Then
                If S1 = 0 Then Str = "-" & Str
                S2 *= -1
            End If
            Str += S2.ToString("D2")

            m_strZeit = Str
            Return Str
        Catch ex As Exception
            Return "--:--"
        End Try
    End Function

    ''' <summary>
    ''' Draws the control's look into a bitmap addressed in parent coordinates, so every position is
    ''' offset by Left and Top. Nothing is drawn when Rounded is above 0. With Transparent set, only
    ''' the optional 3D border is drawn, with no effect and no text. Exceptions are swallowed, so a
    ''' failed draw can leave the bitmap partly painted.
    ''' </summary>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)

        Try
            If Me.Rounded > 0 Then Exit Sub

            Using _graphX As Graphics = Graphics.FromImage(m_Bitmap)
            ' ForeColor and BackColor are refreshed from the stored colours because DrawEffect
            ' receives them as arguments.
            Me.ForeColor = Vordergrundfarbe
            Me.BackColor = Hintergrundfarbe
            Dim bIsDDL As Boolean = False

            If Me.Transparent Then
            Else

                ModRegion.DrawEffect(_graphX, Effects, Left, Top, Width, Height, BackColor, ForeColor)

            End If

            If Darstellung_3D Then
                ' Input fields get border style 1 and other controls style 0; unlike OnPaint, this
                ' path ignores the pressed state.
                If Eingabefeld Then
                    ModRegion.Draw3DBorder(_graphX, Left, Top, Width, Height, 1)
                Else
                    ModRegion.Draw3DBorder(_graphX, Left, Top, Width, Height, 0)
                End If
            End If

            If Not Me.Transparent Then
                Dim H As Integer
                Dim Txt As String = FormatiereWert()
                Dim W As Integer
                Dim X As Integer = Left
                Dim Y As Integer = Top

                ' The 3D border takes 2 pixels on each side, so the text box shrinks by 4. A
                ' 100x30 control at (10,20) gets a text area at X 12 and Y 22, with W 96 and H 26.
                If Darstellung_3D Then
                    X += 2
                    Y += 2
                    W = Width - 4
                    H = Height - 4
                Else
                    X += 0
                    Y += 0
                    W = Width
                    H = Height
                End If

                ' TextWinkel is multiplied by 90 before being passed as the angle, and the colour
                ' goes in as the integer built by GetForeColor.
                If Me.TextWinkel > 0 Then

                    Dim ex_hWnd As IntPtr = IntPtr.Zero
                    ' The handle here is taken from fr, whereas OnPaint uses this control's own
                    ' handle.
                    ex_hWnd = GetHwnd(fr)
                    CFont.DrawTextExt(_graphX, ex_hWnd, Txt, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, X, Y, W, H, 1)

                Else
                    Dim Font As Font
                    ' A font is created for each draw and disposed right after the text is drawn.
                    Font = HoleSchriftart()
                    If Font Is Nothing Then
                        Font = HoleersatzSchriftart()
                    End If
                    ModGlobal.DrawStringWordWrapped(_graphX, Txt, X, Y, W, H, ForeColor, Font, 1)
                    Font.Dispose()
                End If

            End If
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Paints straight onto e.Graphics in control coordinates, and skips everything while
    ''' Clear_Active is set or m_Aktualisieren is False. The order is background, border, then text
    ''' with status overlays, so later layers cover earlier ones. Exceptions are swallowed, and the
    ''' Graphics made from m_bmpOff is disposed in Finally.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim _graphX As Graphics = Nothing

        Try

            If Clear_Active Then Exit Sub
            If Not m_Aktualisieren Then Exit Sub

            ' Check whether the size of the bmpOff is also the same as the Control's
            ' clientsize. If BmpOff is nothing, we'll assume that this is our first
            ' time here.
            Dim bmpSizeWasCorrect As Boolean = False
            ' These Static locals keep the last seen position of this instance across paints,
            ' starting from the position at the first paint.
            Static StaticLeft As Integer = Me.Left
            Static StaticTop As Integer = Me.Top
            If StaticLeft <> Me.Left Then
                StaticLeft = Me.Left
                ' A move sets bmpSizeWasCorrect, which here means the transparent background must
                ' be fetched again for the new position.
                bmpSizeWasCorrect = True
            End If
            If StaticTop <> Me.Top Then
                StaticTop = Me.Top
                bmpSizeWasCorrect = True
            End If
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            Else
                ' A change of ClientSize recreates the bitmap and also forces a new background
                ' fetch. If creating it fails, m_bmpOff stays Nothing and the next paint takes the
                ' first-time branch again.
                If Not (m_bmpOff.Width = Me.ClientSize.Width) Or Not (m_bmpOff.Height = Me.ClientSize.Height) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception
                    End Try
                    bmpSizeWasCorrect = True
                End If
            End If

            _graphX = Graphics.FromImage(m_bmpOff)

            If Me.Transparent Then
                If bmpSizeWasCorrect Then
                    Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If

            Me.BackColor = Hintergrundfarbe

            If Me.Transparent Then
                If Me.Hintergrundbild IsNot Nothing Then
                    ' The source rectangle sits at the control's Left and Top, so Hintergrundbild
                    ' is read in parent coordinates, and the cut-out is drawn onto
                    ' ClientRectangle.
                    e.Graphics.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
                End If
            Else
                ModRegion.DrawEffect(CType(Me, CSteuerelement), e.Graphics)
            End If

            If m_3DDarstellung Then
                ' A pressed input field switches to border style 0, giving visible feedback
                ' between mouse down and mouse up.
                If Me.Eingabefeld And Not (bMouseDown) Then
                    ModRegion.Draw3DBorder(CType(Me, CSteuerelement), e.Graphics, 1)
                Else
                    ModRegion.Draw3DBorder(CType(Me, CSteuerelement), e.Graphics, 0)
                End If
            End If

            Dim H As Integer
            Dim Txt As String = FormatiereWert()
            Dim W As Integer
            Dim X As Integer
            Dim Y As Integer

            If Darstellung_3D Then

                X = 2
                Y = 2
                W = Me.Width - 4
                H = Me.Height - 4
            Else
                X = 0
                Y = 0
                W = Me.Width
                H = Me.Height
            End If

            ' In the rotated branch the status overlays are drawn before the text and no group
            ' markers are drawn at all. In the other branch the overlays come after the text.
            If Me.TextWinkel > 0 Then

                If Me.StatusAdresse.BitAnzahl > 0 Then
                    DrawInactive(e.Graphics)
                End If
                If Me.ValueIsInvalid Then
                    DrawInvalidOnlineValue(e.Graphics, Me.Width, Me.Height, Me.ForeColor)
                End If
                If Me.IsCurrentInputField AndAlso Not (Me.bMouseDown) Then
                    DrawInputFrame(e.Graphics, Me.Width, Me.Height)
                End If

                Dim ex_hWnd As IntPtr = IntPtr.Zero
                ex_hWnd = GetHwnd(Me)
                CFont.DrawTextExt(e.Graphics, ex_hWnd, Txt, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Me.TextWinkel * 90, X, Y, W, H, 1)

            Else
                Dim Font As Font
                Font = HoleSchriftart()

                If Font Is Nothing Then
                    Font = HoleersatzSchriftart()
                End If

                ModGlobal.DrawStringWordWrapped(e.Graphics, Txt, X, Y, W, H, Me.Vordergrundfarbe, Font, 1)
                If Font IsNot Nothing Then
                    Font.Dispose()
                End If
                If Me.StatusAdresse.BitAnzahl > 0 Then
                    DrawInactive(e.Graphics)
                End If
                If Me.ValueIsInvalid Then
                    DrawInvalidOnlineValue(e.Graphics, Me.Width, Me.Height, Me.ForeColor)
                End If
                If Me.IsCurrentInputField AndAlso Not (Me.bMouseDown) Then
                    DrawInputFrame(e.Graphics, Me.Width, Me.Height)
                End If
                ' In group edit mode an input field gets marker 0, or 2 once chosen. Outside edit
                ' mode a chosen field gets 1, and GroupMode_Rectangle also draws 1, so both
                ' conditions can apply together.
                If Not Me.FieldgroupableBlocked Then
                    If (glb_GroupEditMode) AndAlso (Me.Eingabefeld) Then
                        If Not Me.GroupMode_Choosen Then
                            DrawGrouped(e.Graphics, 0)
                        Else
                            DrawGrouped(e.Graphics, 2)
                        End If
                    End If
                    If Not (glb_GroupEditMode) AndAlso (Me.GroupMode_Choosen) Then
                        DrawGrouped(e.Graphics, 1)
                    End If
                    If Me.GroupMode_Rectangle Then
                        DrawGrouped(e.Graphics, 1)
                    End If
                End If
            End If

        Catch ex As Exception
        Finally
            If _graphX IsNot Nothing Then _graphX.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A mouse down already consumed by touch handling is skipped once, and the flag is cleared so
    ''' the next real mouse down is processed.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Me.TouchDownHandled Then
            Me.ProcessDownEvent(e)
        Else
            Me.TouchDownHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the pressed state and repaints but does not arm a click; only ProcessUpEvent sets
    ''' m_callOnClick.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.TouchUpHandled = False
        SetzeSystemEreignisMaustaste(e)

        Me.SetMouseUpStatus()
        bMouseDown = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' Marks the control as pressed and repaints so OnPaint shows the pressed border.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.SetMouseDownStatus()
        bMouseDown = True
        Invalidate()
    End Sub

    ''' <summary>
    ''' Only an input field that saw the press reacts. The release point must lie within 0 to
    ''' Width-1 and 0 to Height-1, and the control must be enabled; a release at X = Width counts as
    ''' outside. The click is only stored here and raised later by Aktualisieren.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)

        Me.SetMouseUpStatus()
        If Me.Eingabefeld Then
            If bMouseDown = True Then
                bMouseDown = False
                Invalidate()
                If e.X >= 0 AndAlso e.Y >= 0 AndAlso _
                    e.X < Me.Width AndAlso e.Y < Me.Height AndAlso Me.IsEnabled = True Then
                    ' Click count and wheel delta are set to 0; only the button and position are
                    ' kept.
                    m_mouseEventArgs = New MouseEventArgs( _
                        e.Button, 0, e.X, e.Y, 0)
                    m_callOnClick = True
                End If

            End If
        End If

    End Sub
    Private pr_Offset_Array As Integer = 0
    ''' <summary>
    ''' Negative values are stored as 0, so -3 becomes 0.
    ''' </summary>
    Public Property ArrayItem() As Integer
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            pr_Offset_Array = Value
        End Set
        Get
            ArrayItem = pr_Offset_Array
        End Get

    End Property

    ''' <summary>
    ''' Each run first repaints if the invalid flag changed, then raises any pending click. It then
    ''' polls the value and both limits, and repaints only when the value, min or max differs from
    ''' the last poll.
    ''' </summary>
    Public Overrides Sub Aktualisieren()

        Try

            If Me.ValueIsInvalid_Changed Then
                Invalidate()
            End If

            If m_callOnClick Then
                ' Waiting until Control.MouseButtons is None keeps OnClick from firing while any
                ' mouse button is still held anywhere.
                If (Control.MouseButtons = System.Windows.Forms.MouseButtons.None) Then
                    m_callOnClick = False
                    MyBase.OnClick(m_mouseEventArgs)
                End If
            End If

            ' #### PVA lesen ... anzeigen ...
            Dim i_changed As Boolean = False
            ' Without a value address (bit count 0) nothing is read, though the steps above have
            ' already run.
            If Me.PVADResse.BitAnzahl = 0 Then Exit Sub

            Dim temp, tMax, tMin As Short

            ' Each read is converted to Short; a result outside -32768 to 32767 throws, and the
            ' empty Catch skips the whole update.
            temp = CType([Global].LesePVA(Me.PVADResse), Short)
            tMax = CType([Global].LesePVA(Me.MaxAdresse), Short)
            tMin = CType([Global].LesePVA(Me.MinAdresse), Short)
            ' Crossed limits are resolved by raising max to min, so min 400 and max 300 both
            ' become 400.
            If tMax < tMin Then
                tMax = tMin
            End If

            ' A limit applies only when its own address has bits; for example, a value of 500 with
            ' a configured max of 300 is shown as 300.
            If Me.MaxAdresse.BitAnzahl > 0 Then
                If temp > tMax Then
                    temp = tMax
                End If
            End If

            If Me.MinAdresse.BitAnzahl > 0 Then
                If temp < tMin Then
                    temp = tMin
                End If
            End If

            ' Formats with the previous PVWert, refreshing Text before the comparison.
            FormatiereWert()

            If PVWert <> temp Then
                PVWert = temp
                i_changed = True
            End If
            If m_MinWert <> tMin Then
                m_MinWert = tMin
                i_changed = True
            End If
            If m_MaxWert <> tMax Then
                m_MaxWert = tMax
                i_changed = True
            End If

            ' Reformatting after the assignment makes Text reflect the new value. When
            ' BinAmLayerAktualisieren is set, the repaint is left out.
            If i_changed Then
                PVWert = temp
                m_MinWert = tMin
                m_MaxWert = tMax
                FormatiereWert()

                If BinAmLayerAktualisieren Then Exit Sub
                Invalidate()

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Releases the bitmap and the region in RGN whether disposing is True or False, then lets the
    ''' base class clean up.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not IsNothing(Me.m_bmpOff) Then
            Me.m_bmpOff.Dispose()
            Me.m_bmpOff = Nothing
        End If

        ModRegion.DeleteRegion(Me, Me.RGN)
        MyBase.Dispose(disposing)

    End Sub

    ''' <summary>
    ''' Left empty so no default background erase happens; OnPaint draws the whole background
    ''' itself.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' bitte nichts malen ;-)

    End Sub

End Class
