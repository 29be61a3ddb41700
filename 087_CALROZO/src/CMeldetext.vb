' Shows a text message chosen by a process value, with its colours and blinking driven by limit
' checks. Aktualisieren reads the value, scales and clamps it, and uses the result as the message
' index. It also compares the value against the lower and upper limit addresses, which sets the
' colour-pair index and blink flag, and invalidates when anything changed. OnPaint draws into an
' offscreen bitmap: background, border, text in the current language, then overlays, before
' copying it to the screen. PaintParent draws the same look straight onto a caller's bitmap in
' parent coordinates. m_BlinkZustand decides which colour of each pair is the background.
Option Explicit On 
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Convert
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Public Class CMeldetext
  Inherits CALROZO.CSteuerelement

#Region "Declarations"
  ''' <summary>
  ''' Read by both paint paths: while true, the input frame is not drawn and the 3D border is drawn
  ''' with style 0 instead of 1.
  ''' </summary>
  Dim bMouseDown As Boolean
  Private m_3DDarstellung As Boolean = False
  ''' <summary>
  ''' Style bit masks per language; every reader caps the language index at 2, so only these three
  ''' entries are used.
  ''' </summary>
  Private m_TextParameter() As Integer = New Integer(2) {}
  Private m_Blinken As Boolean
  ''' <summary>
  ''' Chooses the colour order: when true, back colour comes from Hintergrundfarben and text colour
  ''' from Vordergrundfarben; when false, the two are swapped.
  ''' </summary>
  Private m_BlinkZustand As Boolean
  ''' <summary>
  ''' Font names and sizes per language, read with the language index capped at 2, so the fourth
  ''' entry is never read by this class.
  ''' </summary>
  Private m_Schriftarten() As String = New String(3) {}
  Private m_Schriftgrößen() As Integer = New Integer(3) {}
  ''' <summary>
  ''' OnPaint and GetForeColor index these with 0 for normal, 1 for lower limit reached and 2 for
  ''' upper limit reached.
  ''' </summary>
  Private m_Hintergründe() As Color = New Color(16) {}
  Private m_Vordergründe() As Color = New Color(16) {}
  Private m_Symbol As Boolean
  Private m_NebenAdressenBerechnung As Boolean
  Private m_Nachkommastellen As Integer
  Private m_Meldung As String
  Private m_MeldungsIndex As Integer
  ''' <summary>
  ''' Addresses of the lower and upper limits; these decide the colour index and blink choice in
  ''' Aktualisieren, not the clamping.
  ''' </summary>
  Private m_MinGrenz As PVADR
  Private m_MaxGrenz As PVADR
  ''' <summary>
  ''' Set by Aktualisieren; at most one is true, and the lower-limit check runs last, so it wins.
  ''' </summary>
  Private m_MaxGWErreicht As Boolean
  Private m_MinGWErreicht As Boolean
  Private m_iAusrichtung As Integer
  ''' <summary>
  ''' Offscreen bitmap owned by this control; it is recreated when its size no longer matches the
  ''' client area and released in Dispose.
  ''' </summary>
  Private m_bmpOff As Bitmap = Nothing
  Private pr_Offset_Array As Integer = 0

#End Region

#Region "Properties"
  Public Property MinGWAdresse() As PVADR
    Get
      Return m_MinGrenz
    End Get
    Set(ByVal value As PVADR)
      m_MinGrenz = value
    End Set
  End Property

  Public Property MaxGWAdresse() As PVADR
    Get
      Return m_MaxGrenz
    End Get
    Set(ByVal value As PVADR)
      m_MaxGrenz = value
    End Set
  End Property

  Public Property MeldungsIndex() As Integer
    Get
      Return m_MeldungsIndex
    End Get
    Set(ByVal Value As Integer)
      Try
        m_MeldungsIndex = Value
        ' The project language is zero-based while GetFieldtext is called with a one-based number.
        ' Any failure in the lookup leaves an empty message instead of an exception.
        m_Meldung = GetFieldtext(m_MeldungsIndex, Projekt.AktuelleSprache + 1).Trim
      Catch
        m_Meldung = ""
      End Try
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

  Public Property Nachkommastellen() As Integer
    Get
      Return m_Nachkommastellen
    End Get
    Set(ByVal Value As Integer)
      m_Nachkommastellen = Value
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

  Public Property Darstellung_3D() As Boolean
    Get
      Return m_3DDarstellung
    End Get
    Set(ByVal Value As Boolean)
      m_3DDarstellung = Value
      Me.Invalidate()
    End Set
  End Property

  ''' <summary>
  ''' Reads and writes the project-wide language, so setting it here changes the language seen by
  ''' everything else that reads Projekt.AktuelleSprache.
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

  Public Property Schriftarten() As String()
    Get
      Return m_Schriftarten
    End Get
    Set(ByVal Value As String())
      m_Schriftarten = Value
      Me.Invalidate()
    End Set
  End Property

  Public ReadOnly Property Meldung() As String
    Get
      Return m_Meldung
    End Get
  End Property

  Public ReadOnly Property Blinken() As Boolean
    Get
      Return m_Blinken
    End Get
  End Property

  Public Overrides Property FüNull() As Byte
    Get
      Return m_FüNull
    End Get
    Set(ByVal Value As Byte)
      m_FüNull = Value
      ' Tests bit number PVWert of FüNull; for example, PVWert 2 gives mask 4, so FüNull 6 turns
      ' blinking on.
      If (FüNull And (2 ^ PVWert)) <> 0 Then
        m_Blinken = True
      Else
        m_Blinken = False
      End If
    End Set
  End Property

  Public ReadOnly Property GetFontName() As String
    Get
      Dim defaultFont As Boolean = False
      Dim FontName As String = ""
      ' A FieldFontEx array with more than three entries takes priority and is indexed by the
      ' uncapped language. Otherwise the per-language arrays are used with the index capped at 2.
      ' The other font getters follow the same rule.
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        FontName = Schriftarten(i)
      Else
        FontName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
      End If
      Return FontName
    End Get
  End Property

  Public ReadOnly Property GetFontStyleInteger() As Integer
    Get
      Dim defaultFont As Boolean = False
      Dim iStyles As Integer = Nothing
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        iStyles = Textparameter(i)
      Else
        iStyles = FieldFontEx(Projekt.AktuelleSprache).FontParameter
      End If
      Return iStyles
    End Get
  End Property

  Public ReadOnly Property GetFontStyle() As FontStyle
    Get
      Dim iStyle As FontStyle = Nothing
      Dim defaultFont As Boolean = False
      Dim iStyles As Integer = Nothing
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        iStyles = Textparameter(i)
      Else
        iStyles = FieldFontEx(Projekt.AktuelleSprache).FontParameter
      End If
      ' The mask maps 1 to bold, 2 to italic, 4 to strikeout and 8 to underline; for example, 5
      ' gives Bold Or Strikeout.
      If (iStyles And 1) Then iStyle = FontStyle.Bold
      If (iStyles And 2) Then iStyle = iStyle Or FontStyle.Italic
      If (iStyles And 4) Then iStyle = iStyle Or FontStyle.Strikeout
      If (iStyles And 8) Then iStyle = iStyle Or FontStyle.Underline
      Return iStyle
    End Get
  End Property

  Public ReadOnly Property GetFontSize() As Integer
    Get
      Dim defaultFont As Boolean = False
      Dim iSize As Integer = Nothing
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        iSize = Schriftgrößen(i)
      Else
        iSize = FieldFontEx(Projekt.AktuelleSprache).Fontsize
      End If

      Return iSize
    End Get
  End Property

  Public ReadOnly Property GetForeColor() As Integer
    Get
      Dim farbe As Color
      Dim i As Integer = 0
      ' The upper limit takes precedence over the lower one when choosing the colour pair.
      If m_MaxGWErreicht = True Then i = 2 Else If m_MinGWErreicht = True Then i = 1
      ' Besides returning the text colour, this getter also sets the control's background colour
      ' as a side effect.
      If m_BlinkZustand Then
        MyBase.BackColor = Hintergrundfarben(i)
        farbe = Vordergrundfarben(i)
      Else
        MyBase.BackColor = Vordergrundfarben(i)
        farbe = Hintergrundfarben(i)
      End If
      Dim lColor As Integer = farbe.ToArgb
      ' ToArgb bytes come out little-endian as B, G, R, A. Writing them back as R, G, B, 0 gives
      ' 0x00BBGGRR. For example, opaque red 0xFFFF0000 becomes 0x000000FF.
      Dim bytes As Byte() = BitConverter.GetBytes(lColor)
      bytes(3) = 0   ' Wert für die Transparenz
      Dim buffer As Byte() = New Byte(3) {}
      buffer(0) = bytes(2)
      buffer(1) = bytes(1)
      buffer(2) = bytes(0)
      Return BitConverter.ToInt32(buffer, 0)
    End Get
  End Property
#End Region

#Region "Methods"
#Region "Instanciate / Dispose"
  Public Sub New()
    ' m_Blinken starts False, so this flips m_BlinkZustand to True: the control starts in
    ' non-inverted colours with blinking off.
    Call Me.BlinkenEinAus(m_Blinken)
  End Sub

#End Region

#Region "StandardMethods"

  Public Sub BlinkzustandWechseln()
    m_BlinkZustand = Not m_BlinkZustand
    Me.Invalidate()
  End Sub

  ''' <summary>
  ''' Turning blinking off also forces m_BlinkZustand to True, so a control that stopped mid-blink
  ''' is left in the normal colour order and repainted.
  ''' </summary>
  Private Sub BlinkenEinAus(ByVal EinAus As Boolean)
    If EinAus = False Then
      m_Blinken = False
      If m_BlinkZustand = False Then BlinkzustandWechseln()
    Else
      m_Blinken = True
    End If
  End Sub

  Public Function HoleSchriftart() As Font
    Dim defaultFont As Boolean = False
    Dim FontName As String = ""
    Dim iStyle As FontStyle
    ' Any failure while building the font, such as a bad array index, returns Nothing. Callers
    ' then switch to HoleErsatzSchriftart.
    Try
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        FontName = Schriftarten(i)
        If (Textparameter(i) And 1) Then iStyle = FontStyle.Bold
        If (Textparameter(i) And 2) Then iStyle = iStyle Or FontStyle.Italic
        If (Textparameter(i) And 4) Then iStyle = iStyle Or FontStyle.Strikeout
        If (Textparameter(i) And 8) Then iStyle = iStyle Or FontStyle.Underline
        Return New Font(FontName, Schriftgrößen(i), iStyle)
      Else
        FontName = CStr(glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR))
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) Then iStyle = FontStyle.Bold
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) Then iStyle = iStyle Or FontStyle.Italic
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) Then iStyle = iStyle Or FontStyle.Strikeout
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) Then iStyle = iStyle Or FontStyle.Underline
        Return New Font(FontName, FieldFontEx(Projekt.AktuelleSprache).Fontsize, iStyle)
      End If
    Catch
      Return Nothing
    End Try
  End Function

  Public Function HoleErsatzSchriftart() As Font
    Dim defaultFont As Boolean = False
    ' Fallback font: it keeps the configured style and size but always uses this fixed family, so
    ' text can still be drawn when the configured family fails.
    Dim FontName As String = "Microsoft Sans Serif"
    Dim iStyle As FontStyle
    Try
      If Me.FieldFontEx Is Nothing Then
        defaultFont = False
      ElseIf Me.FieldFontEx.Length > 3 Then
        defaultFont = True
      End If
      If defaultFont = False Then
        Dim i As Integer = Projekt.AktuelleSprache
        If i > 2 Then i = 2
        If (Textparameter(i) And 1) Then iStyle = FontStyle.Bold
        If (Textparameter(i) And 2) Then iStyle = iStyle Or FontStyle.Italic
        If (Textparameter(i) And 4) Then iStyle = iStyle Or FontStyle.Strikeout
        If (Textparameter(i) And 8) Then iStyle = iStyle Or FontStyle.Underline
        Return New Font(FontName, Schriftgrößen(i), iStyle)
      Else
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1) Then iStyle = FontStyle.Bold
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2) Then iStyle = iStyle Or FontStyle.Italic
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4) Then iStyle = iStyle Or FontStyle.Strikeout
        If (FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8) Then iStyle = iStyle Or FontStyle.Underline
        Return New Font(FontName, FieldFontEx(Projekt.AktuelleSprache).Fontsize, iStyle)
      End If
    Catch
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Draws this control onto a bitmap that uses parent coordinates, which is why every position is
  ''' offset by Me.Left and Me.Top.
  ''' </summary>
  Public Sub PaintParent(ByRef m_Bitmap As Bitmap)
    Dim g As Graphics = Nothing
    Try
      '-----------------------BORDER----------------------------
      If Me.Rounded > 0 Then
        Exit Sub
      End If
      '-----------------------Hintergrund----------------------------
      g = Graphics.FromImage(m_Bitmap)
      Dim farbe As Color
      If m_BlinkZustand Then
        MyBase.BackColor = Hintergrundfarben(IndexSetzen(m_Hintergründe))
        farbe = Vordergrundfarben(IndexSetzen(m_Vordergründe))
        MyBase.ForeColor = farbe
      Else
        MyBase.BackColor = Vordergrundfarben(IndexSetzen(m_Vordergründe))
        farbe = Hintergrundfarben(IndexSetzen(m_Hintergründe))
        MyBase.ForeColor = farbe
      End If
      ' A transparent control draws neither background nor text onto the parent bitmap.
      If Transparent Then
      Else
        ' With no effect, both effect colours are the back colour, giving a plain fill.
        If Me.Effects = ModRegion.FieldEffect.None Then
          Call ModRegion.DrawEffect(g, CType(Me.Effects, ModRegion.FieldEffect), Me.Left, Me.Top, Me.Width, Me.Height, Me.BackColor, Me.BackColor)
        Else
          Call ModRegion.DrawEffect(g, CType(Me.Effects, ModRegion.FieldEffect), Me.Left, Me.Top, Me.Width, Me.Height, Me.ForeColor, Me.BackColor)
        End If
      End If
      '------------------Text--------------------------
      If Not Transparent Then
        Dim Text As String = "" & m_Meldung

        Dim Width As Integer
        Dim Height As Integer

        Dim Left As Integer
        Dim Top As Integer

        ' With the 3D look, the text area is inset by 2 pixels on each side so text stays inside
        ' the border; for example, a 100×20 control gets a 96×16 text area at (2,2).
        If Darstellung_3D Then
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

        ' Moves the text rectangle from control coordinates into the parent bitmap's coordinates.
        Left += Me.Left
        Top += Me.Top

        If m_3DDarstellung Then
          If Eingabefeld And Not bMouseDown Then
            Call ModRegion.Draw3DBorder(g, Me.Left, Me.Top, Me.Width, Me.Height, 1)
          Else
            Call ModRegion.Draw3DBorder(g, Me.Left, Me.Top, Me.Width, Me.Height, 0)
          End If
        End If

        ' TextWinkel counts quarter turns, so a value of 1 draws the text rotated by 90 degrees
        ' through the device-context based text routine.
        If TextWinkel > 0 Then

          Dim DC As IntPtr = IntPtr.Zero
          DC = ModAPIWrapper.GetHwnd(fr)

          CFont.DrawTextExt(g, DC, Text, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, Left, Top, Width, Height, m_iAusrichtung)
        Else
          Dim SchriftArt As Font = HoleSchriftart()
          If SchriftArt Is Nothing Then SchriftArt = HoleErsatzSchriftart()
          Call ModGlobal.DrawStringWordWrapped(g, Text, Left, Top, Width, Height, farbe, SchriftArt, m_iAusrichtung)
          SchriftArt.Dispose()
        End If

      End If

    Catch ex As Exception
    Finally
      If g IsNot Nothing Then g.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' Left empty because OnPaint covers the whole client area from the offscreen bitmap, so the
  ''' default background erase is skipped.
  ''' </summary>
  Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    Dim g As Graphics = Nothing
    Try
      ' Same colour-pair choice as GetForeColor: 2 for the upper limit, 1 for the lower limit,
      ' else 0; a transparent control keeps its back colour.
      Dim i As Integer = 0
      If m_MaxGWErreicht = True Then
        i = 2
      ElseIf m_MinGWErreicht = True Then
        i = 1
      End If
      Dim farbe As Color
      If m_BlinkZustand Then
        If Not Transparent Then MyBase.BackColor = Hintergrundfarben(i)
        farbe = Vordergrundfarben(i)
      Else
        If Not Transparent Then MyBase.BackColor = Vordergrundfarben(i)
        farbe = Hintergrundfarben(i)
      End If
      MyBase.ForeColor = farbe

      Dim ParentUpdate As Boolean = False
      ' These Static values are kept per instance and are set on the first paint. A later change
      ' of position marks the transparent background as stale.
      Static iLeft As Integer = Me.Left
      Static iTop As Integer = Me.Top

      If iLeft <> Me.Left Then
        iLeft = Me.Left
        ParentUpdate = True
      End If
      If iTop <> Me.Top Then
        iTop = Me.Top
        ParentUpdate = True
      End If

      '-----------------------------  bmpOff -------------------------------'
      If m_bmpOff Is Nothing Then
        ' The first bitmap uses the full control size; later checks compare against ClientSize and
        ' rebuild the bitmap on any mismatch.
        m_bmpOff = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
      Else
        If (m_bmpOff.Width <> Me.ClientSize.Width) Or (m_bmpOff.Height <> Me.ClientSize.Height) Then
          m_bmpOff.Dispose()
          m_bmpOff = Nothing
          ' If allocation fails, m_bmpOff stays Nothing, Graphics.FromImage then throws, and the
          ' outer Catch skips drawing for this paint.
          Try
            m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
          Catch ex As Exception
          End Try
          ParentUpdate = True
        End If
      End If

      g = Graphics.FromImage(m_bmpOff)
      '-----------------------Hintergrund----------------------------
      If Me.Transparent = True Then
        ' The background snapshot is fetched from the form only after a move or resize, not on
        ' every paint.
        If ParentUpdate Then
          Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
        End If
      End If
      If Me.Transparent = True Then
        If Me.Hintergrundbild Is Nothing Then
        Else
          ' The snapshot is in parent coordinates, so the source rectangle is the control's own
          ' bounds within it.
          g.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
        End If
      Else

        Call ModRegion.DrawEffect(Me, g)
      End If

      ''BORDER
      If m_3DDarstellung Then
        If Eingabefeld And Not bMouseDown Then
          Call ModRegion.Draw3DBorder(Me, g, 1)
        Else
          Call ModRegion.Draw3DBorder(Me, g, 0)
        End If
      End If
      '------------------Text--------------------------

      'Überschreiben mit akutell aktiver Sprache---------
      m_Meldung = GetFieldtext(m_MeldungsIndex, Projekt.AktuelleSprache + 1).Trim
      'Überschreiben mit akutell aktiver Sprache---------

      Dim Text As String = "" & m_Meldung

      ' The message is re-read for the current language on every paint, so a language switch shows
      ' on the next repaint. The rectangle below uses the same 2-pixel inset as PaintParent.
      Dim Width As Integer
      Dim Height As Integer
      Dim Left As Integer
      Dim Top As Integer

      If Darstellung_3D Then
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

      ' In this path the offscreen bitmap, with its overlays, is copied to the screen before the
      ' rotated text is drawn.
      If TextWinkel > 0 Then
        'Dreht die Schrift senkrecht
        If StatusAdresse.BitAnzahl > 0 Then DrawInactive(g)
        If Me.ValueIsInvalid() Then
          DrawInvalidOnlineValue(g, Me.Width, Me.Height, Me.ForeColor)
        End If
        If IsCurrentInputField() AndAlso Not bMouseDown Then DrawInputFrame(g, Me.Width, Me.Height)
        e.Graphics.DrawImage(m_bmpOff, 0, 0)
        Dim DC As IntPtr = IntPtr.Zero
        DC = ModAPIWrapper.GetHwnd(Me)

        CFont.DrawTextExt(g, DC, Text, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, Left, Top, Width, Height, m_iAusrichtung)
      Else
        ' When the configured font cannot be built, the fixed fallback family is used so the
        ' message is still shown.
        Dim SchriftArt As Font = HoleSchriftart()
        If SchriftArt Is Nothing Then
          SchriftArt = HoleErsatzSchriftart()
        End If
        Call ModGlobal.DrawStringWordWrapped(g, Text, Left, Top, Width, Height, farbe, SchriftArt, m_iAusrichtung)
        If Not SchriftArt Is Nothing Then
          SchriftArt.Dispose()
        End If
        ' The inactive, invalid-value and input-frame overlays are drawn after the text, so they
        ' sit on top of it.
        If StatusAdresse.BitAnzahl > 0 Then DrawInactive(g)
        If Me.ValueIsInvalid() Then
          DrawInvalidOnlineValue(g, Me.Width, Me.Height, Me.ForeColor)
        End If
        If IsCurrentInputField() AndAlso Not bMouseDown Then DrawInputFrame(g, Me.Width, Me.Height)
        e.Graphics.DrawImage(m_bmpOff, 0, 0)
      End If
    Catch ex As Exception
    Finally
      If g IsNot Nothing Then g.Dispose()
    End Try
    ' Runs even when drawing failed, so Paint event handlers still fire.
    MyBase.OnPaint(e)
  End Sub

  Public Property ArrayItem() As Integer
    Get
      Return pr_Offset_Array
    End Get
    Set(ByVal Value As Integer)
      ' Negative offsets are clamped to 0.
      If Value < 0 Then
        Value = 0
      End If
      pr_Offset_Array = Value
    End Set
  End Property

  ''' <summary>
  ''' Called cyclically. It reads the raw process value and stores it in PVWert, then scales it with
  ''' Faktor and Offset. It clamps the result to the optional min and max addresses and uses it as
  ''' the message index. It then sets the limit flags and blink mode, and invalidates only when a
  ''' tracked value changed. Any exception, including an Int16 overflow in CShort, aborts the rest
  ''' of the update silently.
  ''' </summary>
  Public Overrides Sub Aktualisieren()
    Dim TextUpdate As Boolean = False
    Try
      ' Per-instance Static values remember what was last seen, so repaints happen only on change.
      ' NETPVWert_C forces a text update on the first call.
      Static NETPVWert_C As Boolean
      Static NetMaxWert_PVA As Integer
      Static NetMinWert_PVA As Integer
      Static NetMax_GW As Integer
      Static NetMin_GW As Integer
      Static NetPVA_PVWert As Integer

      If Me.ValueIsInvalid_Changed Then Me.Invalidate()
      'Nur für Server auswerten, für HMI kann Adresse schon 0 sein
      Dim iPVAWert As Int16 = CShort(LesePVA(PVADResse))
      iPVAWert = iPVAWert

      If (NETPVWert_C = False) Then
        TextUpdate = True
      End If

      PVWert = iPVAWert
      ' For example, raw 3 with Faktor 2 and Offset 1 gives message index 7.
      iPVAWert = CShort(iPVAWert * Faktor + Offset)

      Dim MaxWert As Integer
      Dim MinWert As Integer
      Dim tmpWert As Integer

      m_MinGWErreicht = False
      m_MaxGWErreicht = False
      ' Clamp limits are scaled like the value only when NebenAdressenBerechnung is set; otherwise
      ' the raw limit is compared to the scaled value.
      If Me.MaxAdresse.BitAnzahl > 0 Then
        MaxWert = CInt(LesePVA(MaxAdresse))
        If (NebenAdressenBerechnung) Then
          MaxWert = CInt(MaxWert * Faktor + Offset)
        End If
        If iPVAWert > MaxWert Then iPVAWert = CShort(MaxWert)
        If NetMaxWert_PVA <> MaxWert Then
          NetMaxWert_PVA = MaxWert
          TextUpdate = True
        End If
      End If
      If Me.MinAdresse.BitAnzahl > 0 Then
        MinWert = CInt(LesePVA(MinAdresse))
        If (NebenAdressenBerechnung) Then
          MinWert = CInt(MinWert * Faktor + Offset)
        End If
        If iPVAWert < MinWert Then iPVAWert = CShort(MinWert)
        If NetMinWert_PVA <> MinWert Then
          NetMinWert_PVA = MinWert
          TextUpdate = True
        End If
      End If

      ' With NebenAdressenBerechnung, the scaled value is compared to the scaled limit; without
      ' it, the raw value is compared to the raw limit. For example, with Faktor 10 and raw 5,
      ' limit raw 40: 50 vs 400, or 5 vs 40. The tracked value is the compared value, not the
      ' limit.
      If Me.MaxGWAdresse.BitAnzahl > 0 Then
        tmpWert = iPVAWert
        MaxWert = CInt(LesePVA(MaxGWAdresse))
        If (NebenAdressenBerechnung) Then
          MaxWert = CInt(MaxWert * Faktor + Offset)
        Else
          tmpWert = CInt(LesePVA(PVADResse))
        End If
        If tmpWert > MaxWert Then
          m_MaxGWErreicht = True
          m_MinGWErreicht = False
        End If
        If NetMax_GW <> tmpWert Then
          NetMax_GW = tmpWert
          TextUpdate = True
        End If
      End If
      ' Checked after the upper limit, so if both limits are exceeded the lower-limit state wins.
      If Me.MinGWAdresse.BitAnzahl > 0 Then
        tmpWert = iPVAWert
        MinWert = CInt(LesePVA(MinGWAdresse))
        If (NebenAdressenBerechnung) Then
          MinWert = CInt(MinWert * Faktor + Offset)
        Else
          tmpWert = CInt(LesePVA(PVADResse))
        End If
        If tmpWert < MinWert Then
          m_MinGWErreicht = True
          m_MaxGWErreicht = False
        End If
        If NetMin_GW <> tmpWert Then
          NetMin_GW = tmpWert
          TextUpdate = True
        End If
      End If
      If NetPVA_PVWert <> iPVAWert Then
        NetPVA_PVWert = iPVAWert
        TextUpdate = True
      End If

      ' Goes through the property, which also reloads the message text for the current language.
      MeldungsIndex = iPVAWert

      ' FüNull bit 2 enables blinking at the lower limit, bit 4 at the upper limit and bit 1 in
      ' the normal state; otherwise blinking is switched off and the colours are reset.
      If m_MinGWErreicht = True Then
        If (FüNull And 2) Then
          Call BlinkenEinAus(True)
        Else
          Call BlinkenEinAus(False)
        End If
      End If
      If m_MaxGWErreicht = True Then
        If (FüNull And 4) Then
          Call BlinkenEinAus(True)
        Else
          Call BlinkenEinAus(False)
        End If
      End If

      If m_MaxGWErreicht = False And m_MinGWErreicht = False Then
        If (FüNull And 1) Then
          Call BlinkenEinAus(True)
        Else
          Call BlinkenEinAus(False)
        End If
      End If

      ' In this mode, values and flags are updated but no repaint is requested.
      If BinAmLayerAktualisieren = True Then Exit Sub
      If TextUpdate Then
        NETPVWert_C = True
        Me.Invalidate()
      End If
    Catch
    End Try
  End Sub

#Region "Dispose"
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      ' This guard lets repeated Dispose calls release the region and bitmap only once, while the
      ' base Dispose is still called every time.
      Static m_Disposed As Boolean
      If m_Disposed = False Then
        If RGN.ToInt32 <> 0 Then Call DeleteRegion(Me, RGN)
        If Not IsNothing(m_bmpOff) Then m_bmpOff.Dispose() : m_bmpOff = Nothing
        m_Disposed = True
      End If

      MyBase.Dispose(disposing)
    Finally
    End Try
  End Sub

  Private Sub CMeldetext_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
    ' Forwards the mouse-up event to the shared mouse-button handling.
    SetzeSystemEreignisMaustaste(e)
  End Sub

#End Region
#End Region
#End Region
End Class
