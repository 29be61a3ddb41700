' Implements a push-button field that drives a bit of a process variable: a press writes the
' active value (1, or 0 when inverted) through SchreibePV16, and the release paths write the rest
' value back. Presses come through OnMouseDown or OnMouseMove into ProcessDownEvent. Releases come
' through ProcessUpEvent, the TasterOff variants, OnKeyUp, OnMouseMove or removal from the parent,
' and all of these share the bMouseDown flag. Aktualisieren, the periodic refresh, reads the
' variable, enforces the pressed state and selects a presentation state from 0 to 7 from a second
' address. That state indexes the colours, texts, symbols and animations that OnPaint and
' PaintParent draw.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel


''' <summary>
''' Overrides FüNull, IndexSetzen, Aktualisieren and the press and release processing of
''' CSteuerelement.
''' </summary>
Public Class CTaster
    Inherits CSteuerelement

    ''' <summary>
    ''' True from an accepted press in ProcessDownEvent until a release path clears it.
    ''' Aktualisieren uses it to keep the variable at the active value, and painting uses it to
    ''' choose the 3D border style and to hide the input frame while pressed.
    ''' </summary>
    Private bMouseDown As Boolean
    ''' <summary>
    ''' Whether the current presentation state blinks; set by the FüNull setter and by
    ''' BlinkenEinAus.
    ''' </summary>
    Private m_Blinken As Boolean
    ''' <summary>
    ''' Current blink phase, flipped by BlinkzustandWechseln. When True, the state colours and
    ''' symbol are shown normally; when False, the two colour sets are swapped and an alternative
    ''' symbol may be shown.
    ''' </summary>
    Protected m_BlinkZustand As Boolean
    Public ReadOnly Property Blinken() As Boolean
        Get
            Return m_Blinken
        End Get
    End Property
    ''' <summary>
    ''' Bit mask of blinking states, where bit n set means state n blinks. The setter tests the bit
    ''' selected by PVWert: e.g. Value 5 (binary 101) with PVWert 2 masks 4 and enables blinking,
    ''' while PVWert 1 masks 2 and disables it.
    ''' </summary>
    Public Overrides Property FüNull() As Byte
        Get
            Return m_FüNull
        End Get
        Set(ByVal Value As Byte)
            m_FüNull = Value

            If FüNull And CInt(2 ^ PVWert) Then
                m_Blinken = True
            Else
                m_Blinken = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Address whose value, read in Aktualisieren with LesePVA, selects the presentation state; its
    ''' BitAnzahl also caps the index computed in IndexSetzen.
    ''' </summary>
    Public Property PVAdresse_Darstellung() As PVADR
        Get
            Return m_PVDarstellung
        End Get
        Set(ByVal Value As PVADR)
            m_PVDarstellung = Value
        End Set
    End Property

    Private m_PVDarstellung As PVADR
    ''' <summary>
    ''' Presentation state, kept within 0 to 7; it indexes the texts, colours, symbols and
    ''' animations.
    ''' </summary>
    Private m_WertDarstellung As Int16
    Private m_3DDarstellung As Boolean = False

    ''' <summary>
    ''' When True, Aktualisieren, OnMouseMove, TasterOff and OnParentChanged skip their writes
    ''' instead of enforcing the pressed or released value.
    ''' </summary>
    Private m_IgnoriereSelbstveriegelung As Boolean = False
    ''' <summary>
    ''' Swaps the written values, so a press writes 0 and a release writes 1.
    ''' </summary>
    Private m_inverted As Boolean = False

    ''' <summary>
    ''' Per-language style bits (1 bold, 2 italic, 4 strikeout, 8 underline) for languages 0 to 2,
    ''' used when no extended font table is present; the face names and sizes below use the same
    ''' three-slot layout.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    ''' <summary>
    ''' Eight states by three languages; painting only uses the bound of its first dimension to
    ''' clamp the state before looking up the text number in iFeldtexte.
    ''' </summary>
    Private m_Texte(7, 2) As String
    ''' <summary>
    ''' Sixteen colour slots each, indexed by the presentation state through IndexSetzen; which
    ''' array supplies BackColor and which supplies ForeColor depends on the blink phase.
    ''' </summary>
    Private m_Hintergründe(15) As Color
    Private m_Vordergründe(15) As Color
    Private m_Symbol As Boolean
    ''' <summary>
    ''' One entry per state, each expected to be a Bitmap or an IImage; entries of other types are
    ''' not drawn by either paint method.
    ''' </summary>
    Private m_Symbole(7) As Object
    ''' <summary>
    ''' Per-state file paths; a non-empty path makes Aktualisieren show that state through an
    ''' embedded WebBrowser instead of normal painting.
    ''' </summary>
    Private m_animations(7) As String
    ''' <summary>
    ''' 0 centres the text, 1 (the default) aligns it near, 2 aligns it far, and any other value
    ''' centres it.
    ''' </summary>
    Private m_iAusrichtung As Integer = 1
    ''' <summary>
    ''' Offscreen buffer for OnPaint, recreated when its size no longer matches the client area and
    ''' disposed in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    Private m_animated As Boolean = False
    ''' <summary>
    ''' Child WebBrowser created on demand for animations; Nothing while no animation is active.
    ''' </summary>
    Private m_animationBox As Control = Nothing
    Private m_ABitmap As Bitmap

    ''' <summary>
    ''' The array properties return and store the arrays themselves, so changing an element of a
    ''' returned array changes this control directly. Apart from Schriftarten, their setters don't
    ''' repaint.
    ''' </summary>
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
    Public Property Feldtexte() As String(,)
        Get
            Return m_Texte
        End Get
        Set(ByVal Value As String(,))
            m_Texte = Value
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
    Public Property AlsSymbol() As Boolean
        Get
            Return m_Symbol
        End Get
        Set(ByVal Value As Boolean)
            m_Symbol = Value
        End Set
    End Property
    Public Property Textparameter() As Int32()
        Get
            Return m_TextParameter
        End Get
        Set(ByVal Value As Int32())
            m_TextParameter = Value
        End Set
    End Property
    Public Property Hintergrundfarben() As Color()
        Get
            Return m_Hintergründe
        End Get
        Set(ByVal Value As Color())
            m_Hintergründe = Value
        End Set
    End Property
    Public Property Vordergrundfarben() As Color()
        Get
            Return m_Vordergründe
        End Get
        Set(ByVal Value As Color())
            m_Vordergründe = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this repaints at once; 3D mode insets text and symbols by 2 pixels on each side.
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Invalidate()
        End Set
    End Property

    Public Property IgnoriereSelbstveriegelung() As Boolean
        Get
            Return m_IgnoriereSelbstveriegelung
        End Get
        Set(ByVal value As Boolean)
            m_IgnoriereSelbstveriegelung = value
        End Set
    End Property
    Public Property Inverted() As Boolean
        Get
            Return m_inverted
        End Get
        Set(ByVal Wert As Boolean)
            m_inverted = Wert
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the project-wide Projekt.AktuelleSprache, so setting it on one control
    ''' changes the language for everything that reads that value.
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
		Set(ByVal Value As Integer())
			m_Schriftgrößen = Value
		End Set
	End Property

    ''' <summary>
    ''' Unlike the other array setters here, this one repaints.
    ''' </summary>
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
    ''' Uses the extended font table FieldFontEx only when it has more than three entries, indexed
    ''' by the unclamped language. Otherwise it falls back to m_Schriftarten, where languages above
    ''' 2 use slot 2. GetFontStyleInteger, GetFontStyle, GetFontSize, HoleSchriftart and
    ''' HoleErsatzSchriftart make the same choice for style and size.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Dim fontex_exists As Boolean
            GetFontName = ""
            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                ' Language 3 or higher maps to slot 2, the last entry of the three-slot arrays.
                If sprach_index > 2 Then sprach_index = 2
                Return m_Schriftarten(sprach_index)
            Else
                ' FontNR is an index into the global font list glbFieldFontList.
                Return CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
            End If
         
        End Get
    End Property

    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim fontex_exists As Boolean
            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                If sprach_index > 2 Then sprach_index = 2
                Return m_TextParameter(sprach_index)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
         
        End Get
    End Property

    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            Dim Style As FontStyle
            Dim Params As Integer
            Dim fontex_exists As Boolean
            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                If sprach_index > 2 Then sprach_index = 2
                Params = m_TextParameter(sprach_index)
            Else
                Params = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

            ' Decodes the style bits: e.g. Params 5 (1 + 4) gives Bold plus Strikeout, and 0
            ' leaves FontStyle.Regular.
            If Params And 1 Then
                Style = FontStyle.Bold
            End If

            If Params And 2 Then
                Style = Style Or FontStyle.Italic
            End If

            If Params And 4 Then
                Style = Style Or FontStyle.Strikeout
            End If

            If Params And 8 Then
                Style = Style Or FontStyle.Underline
            End If

            Return Style
        End Get
    End Property

    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim fontex_exists As Boolean
            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                If sprach_index > 2 Then sprach_index = 2
                Return m_Schriftgrößen(sprach_index)
            Else
                Return FieldFontEx(Projekt.AktuelleSprache).Fontsize
            End If
					
        End Get
    End Property

    ''' <summary>
    ''' Returns the colour that painting assigns to ForeColor in the current blink phase, as a
    ''' COLORREF-style integer for CFont.DrawTextExt, with alpha cleared and red moved to the low
    ''' byte.
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim c1, i As Integer
            Dim B1(3), B2(3) As Byte
            If m_BlinkZustand Then
                i = Vordergrundfarben(IndexSetzen(m_Vordergründe)).ToArgb
            Else
                i = Hintergrundfarben(IndexSetzen(m_Hintergründe)).ToArgb
            End If

            ' Example: ARGB &HFF112233 gives the bytes 33 22 11 FF. Alpha is zeroed and red, green
            ' and blue are reordered into 11 22 33 00, which is read back as &H00332211.
            B1 = BitConverter.GetBytes(i)
            B1(3) = 0
            B2(0) = B1(2)
            B2(1) = B1(1)
            B2(2) = B1(0)
            GetForeColor = BitConverter.ToInt32(B2, 0)
        End Get
    End Property

    ''' <summary>
    ''' This constructor skips BlinkenEinAus, so its blink phase starts False, while the
    ''' parameterless one starts in the True phase; InitValue is not used.
    ''' </summary>
    Public Sub New(ByVal InitValue As Decimal)
        MyBase.New()
    End Sub

    Public Sub New()
        MyBase.New()

        ' With m_Blinken still False, this forces m_BlinkZustand to True, so a new non-blinking
        ' field shows its normal colours.
        BlinkenEinAus(m_Blinken)
    End Sub

    ''' <summary>
    ''' Flips the blink phase and repaints; within this class it is only called by BlinkenEinAus.
    ''' </summary>
    Public Overridable Sub BlinkzustandWechseln()
        m_BlinkZustand = Not m_BlinkZustand
        Invalidate()
    End Sub

    ' Methods
    Protected Sub BlinkenEinAus(ByVal EinAus As Boolean)
        ' Turning blinking off leaves the phase at True, so the field does not stay in its swapped
        ' colours; turning blinking on only sets the flag.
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
    ''' Builds the font from the same source as GetFontName, plus the style bits and size. Any
    ''' exception, such as a size the Font constructor rejects, yields Nothing, so callers then try
    ''' HoleErsatzSchriftart.
    ''' </summary>
    Public Function HoleSchriftart() As Font
        Try

            Dim F_Name As String
            Dim F_Typ As FontStyle

            Dim fontex_exists As Boolean
            F_Name = ""
            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                If sprach_index > 2 Then sprach_index = 2
                F_Name = m_Schriftarten(sprach_index)


                If m_TextParameter(sprach_index) And 1 Then
                    F_Typ = FontStyle.Bold
                End If

                If m_TextParameter(sprach_index) And 2 Then
                    F_Typ = F_Typ Or FontStyle.Italic
                End If

                If m_TextParameter(sprach_index) And 4 Then
                    F_Typ = F_Typ Or FontStyle.Strikeout
                End If

                If m_TextParameter(sprach_index) And 8 Then
                    F_Typ = F_Typ Or FontStyle.Underline
                End If

                Return New Font(F_Name, m_Schriftgrößen(sprach_index), F_Typ)
            Else

                F_Name = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1 Then
                    F_Typ = FontStyle.Bold
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2 Then
                    F_Typ = F_Typ Or FontStyle.Italic
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4 Then
                    F_Typ = F_Typ Or FontStyle.Strikeout
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8 Then
                    F_Typ = F_Typ Or FontStyle.Underline
                End If

                Return New Font(F_Name, FieldFontEx(Projekt.AktuelleSprache).Fontsize, F_Typ)

            End If
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same style and size choice as HoleSchriftart but with a fixed face name; painting uses it
    ''' only after HoleSchriftart returned Nothing. It also returns Nothing on an exception.
    ''' </summary>
    Public Function HoleErsatzSchriftart() As Font
        Try

            Dim F_Name As String
            Dim F_Typ As FontStyle
            F_Name = "Microsoft Sans Serif"
            Dim fontex_exists As Boolean

            If FieldFontEx Is Nothing Then
                fontex_exists = False
            Else
                If FieldFontEx.Length > 3 Then
                    fontex_exists = True
                End If
            End If

            If fontex_exists = False Then
                Dim sprach_index As Integer = Projekt.AktuelleSprache
                If sprach_index > 2 Then sprach_index = 2
                If m_TextParameter(sprach_index) And 1 Then
                    F_Typ = FontStyle.Bold
                End If

                If m_TextParameter(sprach_index) And 2 Then
                    F_Typ = F_Typ Or FontStyle.Italic
                End If

                If m_TextParameter(sprach_index) And 4 Then
                    F_Typ = F_Typ Or FontStyle.Strikeout
                End If

                If m_TextParameter(sprach_index) And 8 Then
                    F_Typ = F_Typ Or FontStyle.Underline
                End If

                Return New Font(F_Name, m_Schriftgrößen(sprach_index), F_Typ)
            Else
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1 Then
                    F_Typ = FontStyle.Bold
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2 Then
                    F_Typ = F_Typ Or FontStyle.Italic
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4 Then
                    F_Typ = F_Typ Or FontStyle.Strikeout
                End If

                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8 Then
                    F_Typ = F_Typ Or FontStyle.Underline
                End If

                Return New Font(F_Name, FieldFontEx(Projekt.AktuelleSprache).Fontsize, F_Typ)
            End If
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Background painting is suppressed because OnPaint fills the field itself, either from the
    ''' copied parent background or with DrawEffect.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Do Nothin
    End Sub

    'In einem Container besser einzeichnen als runterkopieren
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)

        ' Draws this field into a container bitmap at its Left/Top position, so all coordinates
        ' here are offset by the control's location. Rounded fields (Rounded > 0) are not drawn
        ' this way, and exceptions are swallowed.
        Try

            If Rounded > 0 Then Return
            Dim G As Graphics
            G = Graphics.FromImage(m_Bitmap)

            Dim AlignmentX As Integer
            Dim DarstellungClipping As Integer
            DarstellungClipping = IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, PVADResse.Offset)
            If DarstellungClipping < 0 Then DarstellungClipping = 1

            ' Maps m_iAusrichtung to a StringAlignment value, which is passed on as an integer.
            Select Case m_iAusrichtung
                Case 0
                    AlignmentX = StringAlignment.Center
                Case 1
                    AlignmentX = StringAlignment.Near
                Case 2
                    AlignmentX = StringAlignment.Far
                Case Else
                    AlignmentX = StringAlignment.Center
            End Select

            Dim color2 As Color
            ' In phase True, BackColor comes from Hintergrundfarben and the text colour from
            ' Vordergrundfarben; phase False swaps the two, which is how blinking becomes visible.
            If m_BlinkZustand Then
                Me.BackColor = Me.Hintergrundfarben(IndexSetzen(m_Hintergründe))
                color2 = Me.Vordergrundfarben(IndexSetzen(m_Vordergründe))
                Me.ForeColor = color2
            Else
                Me.BackColor = Me.Vordergrundfarben(IndexSetzen(m_Vordergründe))
                color2 = Me.Hintergrundfarben(IndexSetzen(m_Hintergründe))
                Me.ForeColor = color2
            End If

            If Me.Transparent Then
            Else
            End If

            ' Text is only drawn for opaque fields; a transparent text field adds nothing here.
            If Not Me.AlsSymbol Then
                If Not Me.Transparent Then

                    Dim ttxx As String
                    Dim nummer As Integer
                    ttxx = ""
                    ' The state index, clamped by the first dimension of m_Texte, selects a text
                    ' number, which GetFieldtext resolves with the language passed as
                    ' AktuelleSprache + 1.
                    nummer = iFeldtexte(IndexSetzen(m_Texte, 0))
                    ttxx = ModGlobal.GetFieldtext(nummer, Projekt.AktuelleSprache + 1)

                    Dim xx As Integer = 0
                    Dim yy As Integer = 0
                    Dim mpwdth As Integer
                    Dim mphght As Integer

                    ' 3D fields inset the text area by 2 pixels on each side: e.g. a 100×40 field
                    ' at (50,20) draws into a 96×36 area starting at (52,22) in the container
                    ' bitmap.
                    If Me.Darstellung_3D Then
                        xx = 2
                        yy = 2
                        mpwdth = Me.Width - 4
                        mphght = Me.Height - 4
                    Else
                        xx = 0
                        yy = 0
                        mpwdth = Me.Width
                        mphght = Me.Height
                    End If
                    xx = xx + Left
                    yy = yy + Top
                    DrawEffect(G, Me.Effects, xx, yy, mpwdth, mphght, Me.BackColor, Me.ForeColor)
                    ' A TextWinkel above 0 draws text rotated by TextWinkel × 90 degrees through a
                    ' window handle, e.g. 1 gives 90; GetForeColor supplies the colour in COLORREF
                    ' order.
                    If TextWinkel > 0 Then
                        Dim efoxx As IntPtr = IntPtr.Zero
                        efoxx = GetHwnd(fr)
                        CFont.DrawTextExt(G, efoxx, ttxx, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, xx, yy, mpwdth, mphght, AlignmentX)


                    Else
                        ' If HoleSchriftart fails, the fallback face is tried; the font is
                        ' disposed after drawing because a new one is created on each call.
                        Dim zeichenschrift As Font = HoleSchriftart()
                        If zeichenschrift Is Nothing Then
                            zeichenschrift = HoleErsatzSchriftart()
                        End If
                        DrawStringWordWrapped(G, ttxx, xx, yy, mpwdth, mphght, color2, zeichenschrift, AlignmentX)
                        If Not zeichenschrift Is Nothing Then
                            zeichenschrift.Dispose()
                        End If
                    End If
                End If
            Else

                'Wenn als Symbol dargestellt werden soll, dann 
                Dim BildNummer As Integer

                ' Phase True shows the state symbol. Phase False shows symbol 1 when the variable
                ' is 0 and symbol 1 exists, and otherwise symbol 0.
                If m_BlinkZustand Then
                    BildNummer = IndexSetzen(m_Symbole)
                Else
                    If Me.PVWert = False And Not (m_Symbole(1) Is Nothing) Then
                        BildNummer = 1
                    End If
                End If

                If (Me.Symbole(BildNummer) Is Nothing) = False Then
                    Dim DoppelterRandBy3DDarstellung As Integer = 0

                    If m_3DDarstellung Then
                        DoppelterRandBy3DDarstellung = 2
                    End If

                    Select Case True
                        Case TypeOf Me.Symbole(BildNummer) Is Bitmap
                            Dim attributes As New ImageAttributes
                            Dim m_Bitmap2 As Bitmap = DirectCast(Me.Symbole(BildNummer), Bitmap)

                            ' A transparent field skips bitmaps that have alpha; all others are
                            ' stretched into the field minus the 3D inset.
                            If Not Transparent OrElse Not BitmapHasAlpha(m_Bitmap2) Then
                                G.DrawImage(m_Bitmap2, New Rectangle(Left + DoppelterRandBy3DDarstellung, Top + DoppelterRandBy3DDarstellung, Width - (2 * DoppelterRandBy3DDarstellung), Height - (2 * DoppelterRandBy3DDarstellung)), 0, 0, m_Bitmap2.Width, m_Bitmap2.Height, GraphicsUnit.Pixel, attributes)
                            End If

                            m_Bitmap2 = Nothing
                        Case TypeOf Me.Symbole(BildNummer) Is IImage
                            ' G must not be used while its device context is held, so ReleaseHdc
                            ' follows directly after the draw.
                            Dim hdc As IntPtr = G.GetHdc()
                            'upperleft.x := vis.pos.x + border.left
                            Dim upperleftx As Integer = Left + DoppelterRandBy3DDarstellung
                            'upperleft.y := vis.pos.y + border.top
                            Dim upperlefty As Integer = Top + DoppelterRandBy3DDarstellung
                            ''lower.x := upperleft.x + vis.Extent.x - (border.right + border.left)
                            Dim lowerx As Integer = upperleftx + Width - (DoppelterRandBy3DDarstellung)
                            ''upperleft.y := vis.pos.y + vis.extent.y - (border.top + border.bottom)
                            Dim lowery As Integer = upperlefty + Height - (DoppelterRandBy3DDarstellung)
                            ' The rectangle carries the left, top, right and bottom edges in
                            ' container coordinates, as in the formulas above.
                            Dim m_Rectangle2 As New Rectangle(Left + DoppelterRandBy3DDarstellung, Top + DoppelterRandBy3DDarstellung, Left + Width - (DoppelterRandBy3DDarstellung), Top + Height - (DoppelterRandBy3DDarstellung))

                            Dim m_IImage2 As IImage = DirectCast(Me.Symbole(BildNummer), IImage)
                            If Not Transparent OrElse Not ImageHasAlpha(m_IImage2) Then
                                m_IImage2.Draw(hdc, m_Rectangle2, IntPtr.Zero)
                            End If

                            G.ReleaseHdc(hdc)
                            m_IImage2 = Nothing

                    End Select
                End If

            End If

            ' The border is drawn last so it sits over the text or symbol; style 1 applies to an
            ' input field that is not pressed, otherwise style 0.
            If m_3DDarstellung Then
                If Eingabefeld And Not bMouseDown Then
                    Call Draw3DBorder(G, Left, Top, Width, Height, 1)
                Else
                    Call Draw3DBorder(G, Left, Top, Width, Height, 0)
                End If
            End If
            G.Dispose()

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Renders into m_bmpOff and copies the result to the screen in one DrawImage call. While an
    ''' animation is active, the WebBrowser child fills the field, so only the 3D border and the
    ''' input frame are painted here.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim G As Graphics
        If m_animated = True Then
            If m_3DDarstellung Then
                If Eingabefeld And Not bMouseDown Then
                    Draw3DBorder(DirectCast(Me, CSteuerelement), e.Graphics, 1)
                Else
                    Draw3DBorder(DirectCast(Me, CSteuerelement), e.Graphics, 0)
                End If
            End If

            If IsCurrentInputField() AndAlso (bMouseDown = False) Then DrawInputFrame(e.Graphics, Width, Height)

        Else
            ' Nothing is drawn while ModGlobal.Clear_Active is set or ModGlobal.m_Aktualisieren is
            ' cleared.
            If ModGlobal.Clear_Active Then
                Exit Sub
            End If

            If Not ModGlobal.m_Aktualisieren Then
                Exit Sub
            End If

            Try
                Dim neuerHintergrund As Boolean = False
                ' Static locals in an instance method are kept per instance; they hold the last
                ' position so that a move triggers a fresh transparent background.
                Static alteLinks As Integer = Left
                Static alteOben As Integer = Top

                If alteLinks <> Left Then
                    alteLinks = Left
                    neuerHintergrund = True
                End If

                If alteOben <> Top Then
                    alteOben = Top
                    neuerHintergrund = True
                End If

                ' The buffer is rebuilt when the client size changes, which also forces a new
                ' background copy. If creating it fails, FromImage below throws and the outer
                ' Catch ends the paint.
                If m_bmpOff Is Nothing Then
                    m_bmpOff = New Bitmap(Width, Height, PixelFormat.Format32bppRgb)
                Else
                    If (m_bmpOff.Width = ClientSize.Width) = False Or Not (m_bmpOff.Height = ClientSize.Height) = True Then
                        m_bmpOff.Dispose()
                        m_bmpOff = Nothing
                        Try
                            m_bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, PixelFormat.Format32bppRgb)
                        Catch ee As Exception
                        End Try

                        neuerHintergrund = True
                    End If
                End If

                G = Graphics.FromImage(m_bmpOff)
                ' For transparent fields, the form supplies a picture of what lies behind this
                ' control; it is fetched again only after a move or resize.
                If Transparent Then
                    If neuerHintergrund Then
                        Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                    End If
                End If

                ' ChangedFlag is set just before the test, so the full redraw below runs on every
                ' paint.
                ChangedFlag = True
                If ChangedFlag Then
                    ChangedFlag = False


                    Dim AlignmentX As Integer

                    Dim DarstellungClipping As Integer
                    DarstellungClipping = IsBit16(VDF(PVADResse.GR, PVADResse.PV).Wert, PVADResse.Offset)
                    If DarstellungClipping < 0 Then DarstellungClipping = 1

                    Select Case m_iAusrichtung
                        Case 0
                            AlignmentX = StringAlignment.Center
                        Case 1
                            AlignmentX = StringAlignment.Near
                        Case 2
                            AlignmentX = StringAlignment.Far
                        Case Else
                            AlignmentX = StringAlignment.Center
                    End Select

                    Dim color2 As Color
                    If m_BlinkZustand Then
                        Me.BackColor = Me.Hintergrundfarben(IndexSetzen(m_Hintergründe))
                        color2 = Me.Vordergrundfarben(IndexSetzen(m_Vordergründe))
                        Me.ForeColor = color2
                    Else
                        Me.BackColor = Me.Vordergrundfarben(IndexSetzen(m_Vordergründe))
                        color2 = Me.Hintergrundfarben(IndexSetzen(m_Hintergründe))
                        Me.ForeColor = color2
                    End If

                    ' Copies the parent background region behind the control: e.g. a field at
                    ' (120,40) sized 80×30 takes source (120,40,80,30) into its own (0,0,80,30).
                    ' Opaque fields are filled by DrawEffect instead.
                    If Me.Transparent AndAlso Me.Hintergrundbild IsNot Nothing Then
                        G.DrawImage(
                          Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top,
                          Me.Width, Me.Height), GraphicsUnit.Pixel)
                    Else
                        DrawEffect(DirectCast(Me, CSteuerelement), G)
                    End If

                    If m_3DDarstellung Then
                        If Eingabefeld And Not bMouseDown Then
                            Draw3DBorder(DirectCast(Me, CSteuerelement), G, 1)
                        Else
                            Draw3DBorder(DirectCast(Me, CSteuerelement), G, 0)
                        End If


                    End If


                    If Not Me.AlsSymbol Then
                        Dim ttxx As String
                        Dim nummer As Integer
                        ttxx = ""
                        nummer = iFeldtexte(IndexSetzen(m_Texte, 0))
                        ttxx = ModGlobal.GetFieldtext(nummer, Projekt.AktuelleSprache + 1)

                        ' An empty text shows only the background and border; the inactive,
                        ' invalid-value, input and group overlays are not drawn.
                        If Len(ttxx) = 0 Then
                            e.Graphics.DrawImage(m_bmpOff, 0, 0)
                            Exit Sub
                        End If

                        Dim xx As Integer = 0
                        Dim yy As Integer = 0
                        Dim mpwdth As Integer
                        Dim mphght As Integer

                        If Me.Darstellung_3D Then
                            xx = 2
                            yy = 2
                            mpwdth = Me.Width - 4
                            mphght = Me.Height - 4
                        Else
                            xx = 0
                            yy = 0
                            mpwdth = Me.Width
                            mphght = Me.Height
                        End If

                        ' Rotated text is drawn onto e.Graphics after the buffer is copied, using
                        ' this control's window handle; in this case only the inactive overlay is
                        ' added to the buffer.
                        If TextWinkel > 0 Then
                            If (StatusAdresse.BitAnzahl > 0) Then DrawInactive(G)
                            e.Graphics.DrawImage(m_bmpOff, 0, 0)
                            Dim efoxx As IntPtr = IntPtr.Zero
                            efoxx = GetHwnd(Me)
                            CFont.DrawTextExt(e.Graphics, efoxx, ttxx, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, xx, yy, mpwdth, mphght, AlignmentX)

                        Else
                            Dim zeichenschrift As Font = HoleSchriftart()
                            If zeichenschrift Is Nothing Then
                                zeichenschrift = HoleErsatzSchriftart()
                            End If

                            DrawStringWordWrapped(G, ttxx, xx, yy, mpwdth, mphght, color2, zeichenschrift, AlignmentX)

                            If Not zeichenschrift Is Nothing Then
                                zeichenschrift.Dispose()
                            End If

                            ' Overlays are drawn in order: inactive shading, invalid-value mark,
                            ' input frame (hidden while pressed), then the group marks, each on
                            ' top of the previous one.
                            If (StatusAdresse.BitAnzahl > 0) Then DrawInactive(G)
                            If ValueIsInvalid() Then
                                DrawInvalidOnlineValue(G, Width, Height, ForeColor)
                            End If

                            If IsCurrentInputField() AndAlso (bMouseDown = False) Then DrawInputFrame(G, Width, Height)

                            ' In group edit mode, an input field shows mark 0 when unchosen and
                            ' mark 2 when chosen. Outside that mode a chosen field shows mark 1,
                            ' as does any field with GroupMode_Rectangle.
                            If glb_GroupEditMode AndAlso Eingabefeld AndAlso Not FieldgroupableBlocked Then
                                If Not Me.GroupMode_Choosen Then
                                    DrawGrouped(G, 0)
                                Else
                                    DrawGrouped(G, 2)
                                End If
                            End If

                            If Not FieldgroupableBlocked Then
                                If (Not glb_GroupEditMode And Me.GroupMode_Choosen) Then DrawGrouped(G, 1)
                                If GroupMode_Rectangle Then DrawGrouped(G, 1)
                            End If

                            e.Graphics.DrawImage(m_bmpOff, 0, 0)
                        End If
                    Else
                        Dim BildNummer As Integer

                        ' Blinking alternates between the state symbol and an alternative: symbol
                        ' 1 for state 0, symbol 0 for the other states, each only if present. E.g.
                        ' state 3 alternates symbols 3 and 0, and state 0 alternates symbols 0 and
                        ' 1.
                        If m_Blinken Then
                            If m_BlinkZustand Then
                                BildNummer = IndexSetzen(m_Symbole)
                            Else
                                If IndexSetzen(m_Symbole) = 0 Then
                                    If Not (m_Symbole(1) Is Nothing) Then
                                        BildNummer = 1
                                    End If
                                Else
                                    If Not (m_Symbole(0) Is Nothing) Then
                                        ' Assigning False stores 0.
                                        BildNummer = False
                                    End If
                                End If
                            End If
                        Else
                            ' Without blinking, the phase stays True after BlinkenEinAus(False),
                            ' so the state symbol is normally shown.
                            If m_BlinkZustand Then
                                BildNummer = IndexSetzen(m_Symbole)
                            Else
                                If PVWert = False And Not (m_Symbole(1) Is Nothing) Then
                                    BildNummer = 1
                                End If
                            End If

                        End If

                        If (Me.Symbole(BildNummer) Is Nothing) = False Then
                            Dim DoppelterRandBy3DDarstellung As Integer = 0

                            If m_3DDarstellung Then
                                DoppelterRandBy3DDarstellung = 2
                            End If

                            Select Case True
                                Case TypeOf Me.Symbole(BildNummer) Is Bitmap
                                    Dim attributes As New ImageAttributes
                                    Dim m_Bitmap2 As Bitmap = DirectCast(Me.Symbole(BildNummer), Bitmap)

                                    ' Stretches the bitmap over the field minus the 3D inset: e.g.
                                    ' a 60×60 field with 3D draws into (2,2,56,56).
                                    G.DrawImage(m_Bitmap2, New Rectangle(DoppelterRandBy3DDarstellung, DoppelterRandBy3DDarstellung, Width - (2 * DoppelterRandBy3DDarstellung), Height - (2 * DoppelterRandBy3DDarstellung)), 0, 0, m_Bitmap2.Width, m_Bitmap2.Height, GraphicsUnit.Pixel, attributes)
                                    m_Bitmap2 = Nothing
                                    attributes.Dispose()
                                Case TypeOf Me.Symbole(BildNummer) Is IImage
                                    Dim hdc As IntPtr = G.GetHdc()
                                    ' Edges again: for a 60×60 field with 3D this gives left 2,
                                    ' top 2, right 58 and bottom 58.
                                    Dim m_Rectangle2 As New Rectangle(DoppelterRandBy3DDarstellung, DoppelterRandBy3DDarstellung, Width - DoppelterRandBy3DDarstellung, Height - DoppelterRandBy3DDarstellung)

                                    Dim m_IImage2 As IImage = DirectCast(Me.Symbole(BildNummer), IImage)
                                    m_IImage2.Draw(hdc, m_Rectangle2, IntPtr.Zero)
                                    G.ReleaseHdc(hdc)
                                    m_IImage2 = Nothing
                            End Select

                        End If

                        ' Drawn again after the symbol so the image cannot cover the border.
                        If m_3DDarstellung Then
                            If Eingabefeld And Not bMouseDown Then
                                Draw3DBorder(DirectCast(Me, CSteuerelement), G, 1)
                            Else
                                Draw3DBorder(DirectCast(Me, CSteuerelement), G, 0)
                            End If

                        End If

                        If (StatusAdresse.BitAnzahl > 0) Then DrawInactive(G)
                        If ValueIsInvalid() Then
                            DrawInvalidOnlineValue(G, Width, Height, ForeColor)
                        End If

                        If IsCurrentInputField() AndAlso (bMouseDown = False) Then DrawInputFrame(G, Width, Height)

                        If glb_GroupEditMode AndAlso Eingabefeld AndAlso Not FieldgroupableBlocked Then
                            If Not Me.GroupMode_Choosen Then
                                DrawGrouped(G, 0)
                            Else
                                DrawGrouped(G, 2)
                            End If
                        End If

                        If Not FieldgroupableBlocked Then
                            If (Not glb_GroupEditMode And Me.GroupMode_Choosen) Then DrawGrouped(G, 1)
                            If GroupMode_Rectangle Then DrawGrouped(G, 1)
                        End If


                        e.Graphics.DrawImage(m_bmpOff, 0, 0)
                    End If


                Else
                    If (StatusAdresse.BitAnzahl > 0) Then DrawInactive(G)
                    If ValueIsInvalid() Then
                        DrawInvalidOnlineValue(G, Width, Height, ForeColor)
                    End If

                    If IsCurrentInputField() AndAlso (bMouseDown = False) Then DrawInputFrame(G, Width, Height)

                    If Not FieldgroupableBlocked Then
                        If (glb_GroupEditMode AndAlso Eingabefeld) Then
                            If Not Me.GroupMode_Choosen Then
                                DrawGrouped(G, 0)
                            Else
                                DrawGrouped(G, 2)
                            End If
                        End If

                        If GroupMode_Rectangle Then DrawGrouped(G, 1)
                    End If


                    e.Graphics.DrawImage(m_bmpOff, 0, 0)
                End If
            Catch ex As Exception
            Finally
                ' G is disposed in Finally, whether or not drawing threw; if FromImage was never
                ' reached, G is still Nothing.
                If G IsNot Nothing Then G.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs the press logic first, then records the pressed button in globals, using the distinct
    ''' values 1, 2 and 4.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Call ProcessDownEvent(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 1
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 2
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 4
        End If
    End Sub

    ''' <summary>
    ''' Keeps the global pointer position in parent coordinates (e.g. e.X 10 on a field at Left 200
    ''' gives 210) and mirrors which buttons are held.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        glbMouseX = Me.Left + e.X
        glbMouseY = Me.Top + e.Y
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 1
        Else
            glbMouseBL = 0
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 2
        Else
            glbMouseBR = 0
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 4
        Else
            glbMouseBM = 0
        End If


        ' The control keeps the mouse captured while a button is held, so moves outside its bounds
        ' still arrive here; leaving the field releases the button through TasterOffLocal.
        If e.X < 0 OrElse e.Y < 0 OrElse e.X > Me.Width OrElse e.Y > Me.Height Then
            TasterOffLocal()
            Exit Sub
        End If

        ' Unless a touch handler took the press, moving back in with left or right held presses
        ' again, and moving with neither held while pressed releases, writing the rest value
        ' unless self-locking is ignored.
        If Not TouchDownHandled Then
            If e.Button = Windows.Forms.MouseButtons.Left And bMouseDown = False Then
                OnMouseDown(e)
            End If

            If e.Button = Windows.Forms.MouseButtons.Right And bMouseDown = False Then
                OnMouseDown(e)
            End If

            If e.Button <> Windows.Forms.MouseButtons.Left Then
                If e.Button <> Windows.Forms.MouseButtons.Right Then
                    If bMouseDown = True Then
                        bMouseDown = False
                        Dim Is_ARRAY As Boolean = False
                        ' Variable type &H8 marks an array variable: writes then target element
                        ' ArrayItem, while -1 is passed for a plain variable.
                        If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                            Is_ARRAY = True
                        End If
                        If m_IgnoriereSelbstveriegelung = False Then
                            If m_inverted Then
                                If Is_ARRAY Then
                                    SchreibePV16(1, PVADResse, ArrayItem)
                                Else
                                    SchreibePV16(1, PVADResse, -1)
                                End If

                            Else
                                If Is_ARRAY Then
                                    SchreibePV16(0, PVADResse, ArrayItem)
                                Else
                                    SchreibePV16(0, PVADResse, -1)
                                End If
                                End If
                        End If

                        Invalidate()
                    End If

                End If
            End If
        End If
    End Sub

  

    ''' <summary>
    ''' Release used when the pointer leaves the field. It writes only when the address has bits
    ''' (BitAnzahl &gt; 0), does not look at IgnoriereSelbstveriegelung, and does nothing if the
    ''' field is not pressed.
    ''' </summary>
    Public Sub TasterOffLocal()

        If bMouseDown Then
            bMouseDown = False
            Dim Is_ARRAY As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                Is_ARRAY = True
            End If

            If PVADResse.BitAnzahl > 0 Then
                If m_inverted Then
                    If Is_ARRAY Then
                        SchreibePV16(1, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(1, PVADResse, -1)
                    End If
                Else
                    If Is_ARRAY Then
                        SchreibePV16(0, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(0, PVADResse, -1)
                    End If
                End If
            End If

            Invalidate()
        End If
      End Sub

    ''' <summary>
    ''' Performs the same steps as TasterOffLocal.
    ''' </summary>
    Public Sub TasterOff_Key()
        If bMouseDown Then
            bMouseDown = False
            Dim Is_ARRAY As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                Is_ARRAY = True
            End If

            If PVADResse.BitAnzahl > 0 Then


                If m_inverted Then
                    If Is_ARRAY Then
                        SchreibePV16(1, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(1, PVADResse, -1)
                    End If
                Else
                    If Is_ARRAY Then
                        SchreibePV16(0, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(0, PVADResse, -1)
                    End If
                    End If
                    End If

            Invalidate()
        End If
      End Sub

    ''' <summary>
    ''' Like TasterOffLocal, but skips the write when self-locking is ignored; bMouseDown is cleared
    ''' and the field repainted either way.
    ''' </summary>
    Public Sub TasterOff()
        If bMouseDown Then
            bMouseDown = False
            Dim Is_ARRAY As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                Is_ARRAY = True
            End If

            If IgnoriereSelbstveriegelung = False Then
                If PVADResse.BitAnzahl > 0 Then

                    If m_inverted Then
                        If Is_ARRAY Then
                            SchreibePV16(1, PVADResse, ArrayItem)
                        Else
                            SchreibePV16(1, PVADResse, -1)
                        End If
                    Else
                        If Is_ARRAY Then
                            SchreibePV16(0, PVADResse, ArrayItem)
                        Else
                            SchreibePV16(0, PVADResse, -1)
                        End If

                    End If
                End If
                    End If

            Invalidate()
        End If
      End Sub

    ''' <summary>
    ''' Keys.LButton releases only a pressed field, while Enter writes the rest value whether or not
    ''' the field was pressed.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim Is_ARRAY As Boolean = False
        If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
            Is_ARRAY = True
        End If


        If e.KeyCode = Keys.LButton Then
            If bMouseDown Then
                bMouseDown = False
                If m_inverted Then
                    If Is_ARRAY Then
                        SchreibePV16(1, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(1, PVADResse, -1)
                    End If
                Else
                    If Is_ARRAY Then
                        SchreibePV16(0, PVADResse, ArrayItem)
                    Else
                        SchreibePV16(0, PVADResse, -1)
                    End If

                End If

                ChangedFlag = True
                Invalidate()
            End If
        End If
        If e.KeyCode = Keys.Enter Then
            If m_inverted Then
                If Is_ARRAY Then
                    SchreibePV16(1, PVADResse, ArrayItem)
                Else
                    SchreibePV16(1, PVADResse, -1)
                End If
            Else
                If Is_ARRAY Then
                    SchreibePV16(0, PVADResse, ArrayItem)
                Else
                    SchreibePV16(0, PVADResse, -1)
                End If

            End If

            ChangedFlag = True
            Invalidate()
        End If


    End Sub

    ''' <summary>
    ''' After ProcessUpEvent, clears the button globals and resets both touch flags, so that
    ''' OnMouseMove again processes the next press.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Call ProcessUpEvent(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 0
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 0
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 0
        End If

        TouchDownHandled = False
        TouchUpHandled = False
    End Sub

    ''' <summary>
    ''' Accepts a press after the debounce, group edit and password checks, marks the field pressed,
    ''' and writes the active value if the bit does not already have it.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Per-instance static counter of permitted presses, reset to 0 on denial and capped at 2.
        Static TastensperreCounter As Integer  'set to zero
        Static pr_tasterEntprellStartzeit As Date
        ' A press within glbTasterEntprellzeit_in_ms of the last accepted press is dropped, and
        ' only accepted presses restart the interval. E.g. with 200 ms, presses at 0, 150 and 250
        ' ms: 150 is dropped, while 250 is accepted as 250 ms after the first. The first press
        ' compares against the default Date and passes.
        If glbTasterEntprellzeit_in_ms > 0 Then
            Dim tasterEntprellEndzeit As Date
            tasterEntprellEndzeit = Date.Now
            Dim tasterEntprellTimerTicks As TimeSpan
            tasterEntprellTimerTicks = tasterEntprellEndzeit - pr_tasterEntprellStartzeit
            Dim i As Integer

            ' TotalMilliseconds is a Double that exceeds the Integer range on the first press, so
            ' it is clamped before CInt.
            i = CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, tasterEntprellTimerTicks.TotalMilliseconds)))

            If i > glbTasterEntprellzeit_in_ms Then
                pr_tasterEntprellStartzeit = tasterEntprellEndzeit
            Else
                Exit Sub
            End If
        End If

        ' In group edit mode a press only toggles the group selection, which is refused for
        ' blocked fields, and nothing is written.
        If glb_GroupEditMode Then

            Me.GroupMode_Choosen = Not Me.GroupMode_Choosen
            If GroupMode_Choosen Then
                If FieldgroupableBlocked Then GroupMode_Choosen = False
            End If
            Invalidate()

            Exit Sub
        End If


        SetMouseDownStatus()
        ' Stores this field in fr.m_Taster as the form's current button.
        fr.m_Taster = Me


        ' With password management set to 1 and a field password, a press needs a logged-in user
        ' (UserLoginTime 1 or more) and permission. A granted press resets the login timer; a
        ' denied one calls BerechtigungVorhanden and aborts.
        If Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
            If BenutzerVerwaltung.UserLoginTime < 1 Then
                TastensperreCounter = 0
                Exit Sub
            End If
            If fr.BerechtigungVorhandenOhneDialog(Passwort) = True Then
                TastensperreCounter = TastensperreCounter + 1
                BenutzerVerwaltung.TimerZurücksetzen()
            Else
                If fr.BerechtigungVorhanden(Passwort) = False Then
                End If
                TastensperreCounter = 0
                Exit Sub
            End If

            If TastensperreCounter > 2 Then
                TastensperreCounter = 2
            End If
        End If


        ' Set before the variable is read and written, so any Aktualisieren from here on treats
        ' the field as pressed; the exit below for missing array data leaves it set.
        bMouseDown = True

        Dim Is_ARRAY As Boolean = False
        If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
            Is_ARRAY = True
        End If

        Dim ArrayCodeString As String = ""
        Dim wereist As Integer

        Dim m_ArrayLesen As ht_ARRAY_Content_Structure
        Dim Ergebnis As Int16
        Ergebnis = 0

        If Is_ARRAY Then
            ' Array contents are looked up by group and variable number padded to three digits,
            ' e.g. GR 5 and PV 12 give the key "005012"; an ArrayItem beyond the end reads the
            ' last element.
            ArrayCodeString = Format(PVADResse.GR, "000") & Format(PVADResse.PV, "000")
            If ht_ARRAY.ContainsKey(ArrayCodeString) Then
                m_ArrayLesen = New ht_ARRAY_Content_Structure
                m_ArrayLesen = CType(ht_ARRAY(ArrayCodeString), ht_ARRAY_Content_Structure)
                wereist = 0
                wereist = Me.ArrayItem
                If wereist > m_ArrayLesen.INT_ARRAY.Length - 1 Then wereist = m_ArrayLesen.INT_ARRAY.Length - 1


                Ergebnis = CType(m_ArrayLesen.INT_ARRAY(wereist), Short)
            Else
                Exit Sub
            End If

        Else
            ' A plain variable reads the raw 16-bit value from VDF; only the bit at Offset is
            ' tested below.
            Ergebnis = VDF(PVADResse.GR, PVADResse.PV).Wert

        End If

        Dim newcurek As Integer = 0
        ' Writes only when the bit is not already at the active value, so a repeated press causes
        ' no extra write.
        If Me.m_inverted Then
            If IsBit16(Ergebnis, PVADResse.Offset) Then
                If Is_ARRAY Then
                    SchreibePV16(0, PVADResse, ArrayItem)
                Else
                    SchreibePV16(0, PVADResse, -1)
                End If

                ChangedFlag = True
            End If
        Else
            If Not IsBit16(Ergebnis, PVADResse.Offset) Then
                If Is_ARRAY Then
                    SchreibePV16(1, PVADResse, ArrayItem)
                Else
                    SchreibePV16(1, PVADResse, -1)
                End If
                    ChangedFlag = True
            End If
        End If

        ' Requires the parent to be a frmRuntime, and records this field's number there as the
        ' current input field.
        CType(Parent, frmRuntime).AktuellesEingabeFeld = Me.Feldnummer
        ' In the group modes, the form is informed of this field through SetGroupListValues and
        ' SetGroupRectList.
        If ModGlobal.glb_GroupActiveMode AndAlso Not FieldgroupableBlocked Then
            fr.SetGroupListValues(Me, 0)
        End If

        If (ModGlobal.GLB_GroupFieldsSimple) AndAlso Not FieldgroupableBlocked Then
            fr.SetGroupRectList(Me)
        End If


        Invalidate()

    End Sub

    ''' <summary>
    ''' Sets the mouse-button system event and Tasterfeld_wurde_losgelassen, writes the rest value
    ''' if the field is enabled, clears bMouseDown and informs the group lists. Unlike the press, it
    ''' writes without checking the current value.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Group edit mode handled the press as a selection toggle, so the release does nothing.
        If glb_GroupEditMode Then


            Exit Sub
        End If

        SetzeSystemEreignisMaustaste(e)
        SetzeSystemEreigniss(Systemereignisse.Tasterfeld_wurde_losgelassen)

        SetMouseUpStatus()

        ' A disabled field still clears bMouseDown below but writes nothing.
        If IsEnabled() Then
            Dim Is_ARRAY As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                Is_ARRAY = True
            End If

            If Me.m_inverted Then
                If Is_ARRAY Then
                    SchreibePV16(1, PVADResse, ArrayItem)
                Else
                    SchreibePV16(1, PVADResse, -1)
                End If
            Else
                If Is_ARRAY Then
                    SchreibePV16(0, PVADResse, ArrayItem)
                Else
                    SchreibePV16(0, PVADResse, -1)
                End If

            End If
        End If

        If bMouseDown Then bMouseDown = False


        If ModGlobal.glb_GroupActiveMode AndAlso Not FieldgroupableBlocked Then
            fr.SetGroupListValues(Me, 0)
        End If
        If (ModGlobal.GLB_GroupFieldsSimple) AndAlso Not FieldgroupableBlocked Then
            fr.SetGroupRectList(Me)
        End If

        ChangedFlag = True
        Invalidate()


    End Sub

    ''' <summary>
    ''' Static locals are per instance here, so the guard releases this control's region, buffer,
    ''' bitmap and WebBrowser only once, while MyBase.Dispose still runs on each call.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Static disposed As Boolean

        Try
            ' Prevent multiple disposal
            If Not disposed Then
                ' A nonzero RGN handle is freed through DeleteRegion.
                If RGN.ToInt32 <> 0 Then DeleteRegion(Me, RGN)
                If Not IsNothing(m_bmpOff) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                End If
                If m_ABitmap IsNot Nothing Then
                    m_ABitmap.Dispose()
                End If
                If m_animationBox IsNot Nothing Then
                    m_animationBox.Dispose()
                End If

                ' Flag disposal
                disposed = True
            End If

            MyBase.Dispose(disposing)
        Finally

        End Try
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Creates the animation WebBrowser over the field, inset by 2 pixels in 3D mode so the border
    ''' stays visible, and anchored on all sides so it follows resizes. Failures are swallowed, so
    ''' m_animationBox can stay Nothing.
    ''' </summary>
    Private Sub initAnimationBox()
        Try
            Dim borderPx As Integer
            Dim borderPy As Integer
            Dim copyWidth As Integer
            Dim copyHeight As Integer
            If m_3DDarstellung Then
                borderPx = 2
                borderPy = 2
                copyWidth = Width - 4
                copyHeight = Height - 4
            Else
                borderPx = 0
                borderPy = 0
                copyWidth = Width
                copyHeight = Height
            End If

            m_animationBox = New WebBrowser
            With DirectCast(m_animationBox, WebBrowser)
                .Left = borderPx
                .Top = borderPy
                .Width = copyWidth
                .Height = copyHeight
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            End With

            Me.Controls.Add(m_animationBox)
        Catch ex As Exception
            ' * DO NOTHING
        End Try
    End Sub

    ''' <summary>
    ''' Shows the file as an image scaled to fill a div of 90% of the page by setting DocumentText.
    ''' The path becomes a file URI; a path the Uri class cannot parse, such as a relative one,
    ''' throws and is ignored.
    ''' </summary>
    Private Sub SetAnimation(ByVal animationPath As String)
        Try
            If animationPath IsNot Nothing AndAlso animationPath <> String.Empty Then
                If m_animationBox IsNot Nothing AndAlso TypeOf m_animationBox Is WebBrowser Then
                    With DirectCast(m_animationBox, WebBrowser)
                        .DocumentText = "<html> " & "<div style='height:90%; width:90%'> " & "<img src='" & New System.Uri(animationPath).ToString() & "' alt='nee' style='width:100%; height:100%' /> " & "</div> " & "</html>"
                    End With
                End If
            End If
        Catch ex As Exception
            ' * DO NOTHING
        End Try
    End Sub

    Private pr_Offset_Array As Integer = 0
    ''' <summary>
    ''' Element index for array variables; negative values become 0, and larger values are clamped
    ''' to the last element where they are used.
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
    ''' False until the first Aktualisieren, which therefore always applies the presentation state
    ''' once.
    ''' </summary>
    Private m_initialized As Boolean
    ''' <summary>
    ''' Reads the variable, enforces the value that matches bMouseDown, then re-evaluates the
    ''' presentation state and repaints only when it changed.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            ' A change in validity repaints even when the state below stays the same.
            If ValueIsInvalid_Changed Then Invalidate()


            Dim Is_ARRAY As Boolean = False
            If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                Is_ARRAY = True
            End If

            If Is_ARRAY Then
                Dim ArrayCodeString As String
                ArrayCodeString = Format(PVADResse.GR, "000") & Format(PVADResse.PV, "000")
                If ht_ARRAY.ContainsKey(ArrayCodeString) Then
                    Dim m_ArrayLesen As New ht_ARRAY_Content_Structure
                    m_ArrayLesen = CType(ht_ARRAY(ArrayCodeString), ht_ARRAY_Content_Structure)
                    Dim wereist As Integer
                    wereist = 0
                    wereist = Me.ArrayItem
                    If wereist > m_ArrayLesen.INT_ARRAY.Length - 1 Then wereist = m_ArrayLesen.INT_ARRAY.Length - 1


                    PVWert = m_ArrayLesen.INT_ARRAY(wereist)

                    ' A 16-bit address uses the element as it is; narrower addresses extract their
                    ' bits with GetBits16, using Offset and BitAnzahl.
                    If PVADResse.BitAnzahl = 16 Then
                    Else
                        PVWert = GetBits16(PVWert, PVADResse.Offset, PVADResse.BitAnzahl)
                    End If

                Else
                    ' Without cached array data nothing is updated, including the presentation
                    ' state.
                    Exit Sub

                End If
            Else
                PVWert = LesePV16(PVADResse)
            End If


            ' While pressed, the variable is forced to the active value; while released, it is
            ' forced back to the rest value, so a value changed elsewhere is rewritten on the next
            ' refresh. E.g. not inverted and released, a read of 1 writes 0. Only the exact values
            ' 0 and 1 trigger a write.
            If m_IgnoriereSelbstveriegelung = False Then
                If Me.bMouseDown Then
                    If Me.m_inverted Then
                        If Me.PVWert = 1 Then
                            If Is_ARRAY Then
                                SchreibePV16(0, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(0, PVADResse, -1)
                            End If
                        End If
                    Else
                        If Me.PVWert = 0 Then
                            If Is_ARRAY Then
                                SchreibePV16(1, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(1, PVADResse, -1)
                            End If
                        End If
                    End If

                Else
                    If m_inverted Then
                        If PVWert = 0 Then
                            If Is_ARRAY Then
                                SchreibePV16(1, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(1, PVADResse, -1)
                            End If

                        End If
                    Else
                        If PVWert = 1 Then
                            If Is_ARRAY Then
                                SchreibePV16(0, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(0, PVADResse, -1)
                            End If

                        End If
                    End If

                End If
            End If

            Dim N_StateChanged As Boolean
            Dim Nval As Int16
            ' Without a presentation address, Nval stays 0, no change is detected, and only the
            ' first refresh applies state 0.
            If PVAdresse_Darstellung.BitAnzahl > 0 Then
                Nval = LesePVA(PVAdresse_Darstellung)
                ' The LesePVA result is clamped to 0..7, the eight states the per-state arrays
                ' hold.
                If Nval > 7 Then
                    Nval = 7
                End If

                If Nval < 0 Then
                    Nval = 0
                End If

                N_StateChanged = (Nval <> m_WertDarstellung)
            End If


            If N_StateChanged OrElse Not m_initialized Then

                m_initialized = True

                m_WertDarstellung = Nval
                If m_WertDarstellung > 7 Then
                    m_WertDarstellung = 7
                End If

                If m_WertDarstellung < 0 Then
                    m_WertDarstellung = 0
                End If

                ' Bit m_WertDarstellung of FüNull decides blinking: e.g. FüNull 12 (bits 2 and 3)
                ' blinks in states 2 and 3 but not in state 1.
                If Me.FüNull And 2 ^ m_WertDarstellung Then
                    BlinkenEinAus(True)
                Else
                    BlinkenEinAus(False)
                End If

                Dim stateToDraw As Integer = Nval
                If stateToDraw < 0 Then
                    stateToDraw = 0
                ElseIf stateToDraw > 7 Then
                    stateToDraw = 7
                End If
                ' A non-empty animation path switches to the WebBrowser display, and the file is
                ' loaded only if it exists. An empty path removes and disposes the box, returning
                ' the field to normal painting.
                If m_animations(stateToDraw) IsNot Nothing AndAlso m_animations(stateToDraw) <> String.Empty Then
                    m_animated = True
                    If m_animationBox Is Nothing Then
                        initAnimationBox()
                    End If
                    If System.IO.File.Exists(m_animations(stateToDraw)) Then
                        SetAnimation(m_animations(stateToDraw))
                    End If
                Else
                    m_animated = False
                    If m_animationBox IsNot Nothing Then
                        Me.Controls.Remove(m_animationBox)
                        m_animationBox.Dispose()
                        m_animationBox = Nothing
                    End If
                End If

                ChangedFlag = True

                ' During a layer update the repaint is left out; ChangedFlag is already set.
                If BinAmLayerAktualisieren Then
                    Exit Sub
                End If

                Invalidate()


            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Turns the presentation state into an index for arr: it is capped first by the largest value
    ''' the presentation address can hold, then by the array's last index, then at 0. E.g. BitAnzahl
    ''' 2 with state 5 gives 3, and BitAnzahl 0 gives 0. On an exception the function returns 0, the
    ''' default Short.
    ''' </summary>
    Protected Overloads Overrides Function IndexSetzen(ByVal arr As Array) As Short

        Try
            Dim Nval As Decimal
            Nval = m_WertDarstellung

            If Nval > (2 ^ m_PVDarstellung.BitAnzahl) - 1 Then
                Return CInt(2 ^ m_PVDarstellung.BitAnzahl) - 1
            End If
            If Nval >= arr.Length Then Return arr.Length - 1
            If Nval < 0 Then Return 0

            Return CShort(Nval)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Same clamping, but against the upper bound of one dimension; painting passes dimension 0 of
    ''' m_Texte, whose bound is 7.
    ''' </summary>
    Protected Overloads Overrides Function IndexSetzen(ByVal arr As Array, ByVal dimension As Int32) As Short
        Try
            Dim Nval As Decimal
            Nval = m_WertDarstellung
            If Nval > (2 ^ Me.PVAdresse_Darstellung.BitAnzahl) - 1 Then
                Return CInt(2 ^ Me.PVAdresse_Darstellung.BitAnzahl) - 1
            End If
            Dim DimUB As Integer = arr.GetUpperBound(dimension)
            If Nval > DimUB Then Return DimUB
            If Nval < 0 Then Return 0

            Return CShort(Nval)


        Catch
        End Try

    End Function

    ''' <summary>
    ''' When the control loses its parent, a field that does not ignore self-locking writes the rest
    ''' value if PVWert differs from it, so the variable is not left at the active value.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        Try
            If Me.Parent Is Nothing Then
                Dim Is_ARRAY As Boolean = False
                If VDF(PVADResse.GR, PVADResse.PV).VariablenTyp = &H8 Then
                    Is_ARRAY = True
                End If

                If m_IgnoriereSelbstveriegelung = False Then
                    'Beim Schließen des aktuellen Bildes soll der Taster freigegeben werden
                    If Me.m_inverted Then
                        If Me.PVWert <> 1 Then
                            If Is_ARRAY Then
                                SchreibePV16(1, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(1, PVADResse, -1)
                            End If
                        End If
                    Else
                        If PVWert <> 0 Then
                            If Is_ARRAY Then
                                SchreibePV16(0, PVADResse, ArrayItem)
                            Else
                                SchreibePV16(0, PVADResse, -1)
                            End If
                        End If
                    End If
                End If

            End If

            MyBase.OnParentChanged(e)
        Catch
        End Try
    End Sub

End Class
