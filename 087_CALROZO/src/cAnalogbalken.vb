' Draws a process value as a bar filled between a lower and an upper bound, and lets the user drag
' a grip or press plus or minus to write a new value back. Aktualisieren is the hub: it reads the
' value, the bounds and two warning limits from their PV addresses, scales them by Faktor and
' Offset, and turns the value into m_Prozent. It also sets the limit flags and blink state, places
' the grip and invalidates. OnPaint then builds the background, bar, dashed limit lines, border,
' grip and status overlays in an off-screen bitmap, with DrawEffect stretching cached gradient
' strips. A drag is armed on the first left-button move and follows the pointer into Prozent;
' MouseLosgelassen then converts that percentage back to a raw value, writes it and calls
' Aktualisieren again.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing

Public Class CAnalogbalken
    Inherits CSchalter

    ''' <summary>
    ''' 1 while a grip drag is armed (set on the first left-button move), 0 otherwise; grips 1, 3
    ''' and 5 are only painted while it is 1.
    ''' </summary>
    Private MouseStatus As Integer
    ''' <summary>
    ''' Grip position in client pixels, together with EingabeY; Aktualisieren and MyLostFocus derive
    ''' it from m_Prozent, and the pointer sets it while dragging.
    ''' </summary>
    Private EingabeX As Integer
    Private EingabeY As Integer

    ''' <summary>
    ''' Fill level in percent of the span between m_MinWert and m_MaxWert; BalkenRechteck and the
    ''' grip position are derived from it.
    ''' </summary>
    Private m_Prozent As Double
    ''' <summary>
    ''' Last displayed value: multiplied by Faktor, shifted by Offset and clamped to configured
    ''' bounds. IncreaseValue and DecreaseValue step from it.
    ''' </summary>
    Public m_PVWert As Double
    ''' <summary>
    ''' Bounds in display units, taken from MinAdresse and MaxAdresse or, when those have no bits,
    ''' from the range of the value's data width.
    ''' </summary>
    Public m_MinWert As Double
    Public m_MaxWert As Double
    ''' <summary>
    ''' Warning limits read from the limit addresses; they are multiplied by Faktor only when
    ''' NebenAdressenBerechnung is set, and never shifted by Offset.
    ''' </summary>
    Private m_MinGW As Double
    Private m_MaxGW As Double
    ''' <summary>
    ''' Raw value last written by MouseLosgelassen while group mode is active; it is passed to the
    ''' group before being replaced.
    ''' </summary>
    Public OldValue As Double

    ''' <summary>
    ''' Addresses of the warning limits; BitAnzahl 0 means no limit, which disables both the warning
    ''' state and its dashed line.
    ''' </summary>
    Private m_MinGWAdr As ModGlobal.PVADR
    Private m_MaxGWAdr As ModGlobal.PVADR

    ''' <summary>
    ''' Grip style: 0 none, 1/2/7 small slider, 3/4/8 wide slider, 5/6/9 knob. Styles 1, 3 and 5
    ''' show only while dragging; 7, 8 and 9 suppress the bar and its background fill in OnPaint.
    ''' </summary>
    Private m_grip As Integer

    ''' <summary>
    ''' Aktualisieren sets these so that at most one is true. Max gives paint state 2, min gives 1
    ''' and neither gives 0, which indexes Hintergrundfarben and Vordergrundfarben.
    ''' </summary>
    Private m_MaxGWErreicht As Boolean
    Private m_MinGWErreicht As Boolean

    ''' <summary>
    ''' Edge the bar grows from, as BalkenRechteck computes it: 0 from the left edge rightwards, 1
    ''' from the bottom upwards, 2 from the right edge leftwards, 3 from the top downwards.
    ''' </summary>
    Private m_iWinkel As Integer = 0

    ''' <summary>
    ''' Pending-redraw flag. It starts True so the first Aktualisieren always computes the fill, and
    ''' it stays True if that call returns before invalidating.
    ''' </summary>
    Private m_bAktualisieren As Boolean = True
    ''' <summary>
    ''' Off-screen bitmap OnPaint draws into; it is rebuilt when the client size changes and
    ''' released in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing

    Private m_inputMethod As InputMethod
    ''' <summary>
    ''' Step in display units for the plus and minus keys; 0 disables keyboard stepping.
    ''' </summary>
    Private m_stepWidth As Integer
    ''' <summary>
    ''' When set, OnPaint draws dashed lines at warning limits that lie strictly inside the bar's
    ''' bounds.
    ''' </summary>
    Private m_indicateMinMax As Boolean
    ''' <summary>
    ''' For 32-bit addresses, 1 reads and writes as float, 2 reads as unsigned and anything else as
    ''' signed integer; narrower addresses ignore it.
    ''' </summary>
    Private m_Darstellung As Integer 'User oder Float

    Private m_NebenAdressenBerechnung As Boolean 'Nebenadressen (minGW,MaxGW,MinWert,maxWert) im Designer mit Faktor multiplizieren

    Public Property NebenAdressenBerechnung() As Boolean
        Get
            Return m_NebenAdressenBerechnung
        End Get
        Set(ByVal Value As Boolean)
            m_NebenAdressenBerechnung = Value
        End Set
    End Property

    ''' <summary>
    ''' Deferred click: ProcessUpEvent stores the event here, and Aktualisieren raises OnClick once
    ''' all mouse buttons are up.
    ''' </summary>
    Dim m_callOnClick As Boolean = False
    Dim m_mouseEventArgs As MouseEventArgs

    ''' <summary>
    ''' Blink phase: True paints the bar in foreground colours, False paints it in background
    ''' colours so it vanishes.
    ''' </summary>
    Private m_BlinkZustand As Boolean 'Mo06


    Public Property InputMethod() As InputMethod
        Get
            Return m_inputMethod
        End Get
        Set(ByVal Value As InputMethod)
            m_inputMethod = Value
        End Set
    End Property

    Public Property StepWidth() As Integer
        Get
            Return m_stepWidth
        End Get
        Set(ByVal Value As Integer)
            m_stepWidth = Value
        End Set
    End Property

    Public Property IndicateMinMax() As Boolean
        Get
            Return m_indicateMinMax
        End Get
        Set(ByVal Value As Boolean)
            m_indicateMinMax = Value
        End Set
    End Property

    Public Property Grip() As Integer
        Get
            Return m_grip
        End Get
        Set(ByVal Value As Integer)
            m_grip = Value
        End Set
    End Property


    Public Property Winkel() As Integer
        Get
            Return m_iWinkel
        End Get
        Set(ByVal Value As Integer)
            m_iWinkel = Value
        End Set
    End Property

    Public Property MinGWAdresse() As ModGlobal.PVADR
        Get
            Return m_MinGWAdr
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            m_MinGWAdr = Value
        End Set
    End Property

    Public Property MaxGWAdresse() As ModGlobal.PVADR
        Get
            Return m_MaxGWAdr
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            m_MaxGWAdr = Value
        End Set
    End Property

    ''' <summary>
    ''' The drag code writes this property. Aktualisieren sets m_Prozent directly, and
    ''' MouseLosgelassen reads this as the position to commit.
    ''' </summary>
    Public Property Prozent() As Double
        Get
            Return m_Prozent
        End Get
        Set(ByVal Value As Double)
            m_Prozent = Value
        End Set
    End Property

    ' --- Neu ----
    Public Property Darstellung() As Integer
        Get
            Return m_Darstellung
        End Get
        Set(ByVal Value As Integer)
            ' Invalidate repaints with the new interpretation, but the stored values are only read
            ' again on the next Aktualisieren.
            m_Darstellung = Value
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Returns the area that still needs the background colour beside the bar. In the hidden blink
    ''' phase the whole client area is returned, because the bar is then painted in background
    ''' colours too. Example at angle 0 with width 200 and a bar 50 wide: x 50, width 150. At angle
    ''' 1 the height is the bar rectangle's, which BalkenRechteck makes the full client height, so
    ''' the background covers everything and the bar is drawn over it.
    ''' </summary>
    Private Function HGRechteck(ByVal _Winkel As Integer, ByVal BalkenRechteck As Rectangle) As Rectangle
        Dim ret As Rectangle

        If m_BlinkZustand = False Then
            Return ClientRectangle
        End If

        Select Case _Winkel
            Case 0 ' Rechts

                ret = New Rectangle(BalkenRechteck.Width, 0, ClientRectangle.Width - BalkenRechteck.Width, ClientRectangle.Height)
            Case 1 ' Oben

                ret = New Rectangle(0, 0, ClientRectangle.Width, BalkenRechteck.Height)
            Case 2 ' Links

                ret = New Rectangle(0, 0, ClientRectangle.Width - BalkenRechteck.Width, ClientRectangle.Height)
            Case 3 ' unten

                ret = New Rectangle(0, BalkenRechteck.Height, ClientRectangle.Width, ClientRectangle.Height - BalkenRechteck.Height)
        End Select

        Return ret
    End Function


    ''' <summary>
    ''' Converts m_Prozent into the bar rectangle in client coordinates; Double results are rounded
    ''' to integers on assignment. Example at angle 0, width 200 and 25 %: width 50. At angle 1 with
    ''' height 100 and 30 %, Y is 70 but the height stays 100, so the rectangle reaches past the
    ''' bottom. PaintParent subtracts Y to trim it; in OnPaint the excess falls outside the bitmap.
    ''' </summary>
    Private Function BalkenRechteck() As Rectangle
        Dim i As Integer, ret As Rectangle

        Select Case Winkel
            Case 0 ' Rechts
                i = ClientRectangle.Width * m_Prozent / 100
                ret = New Rectangle(0, 0, i, ClientRectangle.Height)
            Case 1 ' Oben
                ret = New Rectangle(0, ClientRectangle.Height * (100 - m_Prozent) / 100, ClientRectangle.Width, ClientRectangle.Height)
            Case 2 ' Links
                ' Angle 2 starts the bar at the unfilled share, so its right edge meets the
                ' client's right edge.
                ret = New Rectangle(ClientRectangle.Width * (100 - m_Prozent) / 100, 0, ClientRectangle.Width * m_Prozent / 100, ClientRectangle.Height)
            Case 3 ' Unten
                ret = New Rectangle(0, 0, ClientRectangle.Width, ClientRectangle.Height * m_Prozent / 100)
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' Paints one rectangle flat when Effects is 0, otherwise with the configured effect. The
    ''' effect is rendered once into a strip one pixel long along the bar and full size across it.
    ''' That strip is cached in EffectHash under a key of thickness, colours and effect (plus angle
    ''' for vertical bars) and stretched to the requested size. Example: a 200x20 horizontal bar
    ''' builds a 1x20 strip, and any other horizontal bar 20 high with the same colours and effect
    ''' reuses it.
    ''' </summary>
    Private Sub DrawEffect(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
        'war DrawEffectNew
        Dim brush As SolidBrush = Nothing
        Dim mG As Graphics = Nothing
        Dim strHash As String = Nothing

        Try

            If Effects = 0 Then
                brush = New SolidBrush(col1)
                g.FillRectangle(brush, x, y, w, h)
            Else

                Select Case m_iWinkel
                    Case 0, 2 'links/rechts
                        ' Horizontal keys leave out width and angle, so bars at angles 0 and 2
                        ' share cached strips.
                        strHash = h.ToString & ":" & Hex(col1.ToArgb) & ":" & Hex(col2.ToArgb) & ":" & CType(Effects, FieldEffect).ToString
                    Case 1, 3 ' unten
                        strHash = m_iWinkel.ToString & ":" & w.ToString & ":" & Hex(col1.ToArgb) & ":" & Hex(col2.ToArgb) & ":" & CType(Effects, FieldEffect).ToString
                End Select

                If EffectHash.Count > 0 Then
                    If EffectHash.ContainsKey(strHash) Then
                        ModRegion.DrawStretchedImage(g, CType(EffectHash.Item(strHash), Bitmap), x, y, w, h)
                        ' Exit Sub still runs the Finally block, which disposes any brush or
                        ' Graphics created so far.
                        Exit Sub
                    End If
                End If

                Dim InternbufferBITMAP As Bitmap = Nothing
                Select Case m_iWinkel
                    Case 0, 2 'links/rechts
                        InternbufferBITMAP = New Bitmap(1, h, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Case 1, 3 ' unten
                        InternbufferBITMAP = New Bitmap(w, 1, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                End Select

                ' For angles outside 0 to 3 no strip is created and nothing is painted.
                If Not InternbufferBITMAP Is Nothing Then
                    mG = Graphics.FromImage(InternbufferBITMAP)
                    DrawEffectNew(mG, Effects, 0, 0, InternbufferBITMAP.Width, InternbufferBITMAP.Height, col1, col2)
                    ModRegion.DrawStretchedImage(g, InternbufferBITMAP, x, y, w, h)
                    ' The strip is not disposed here because the cache keeps it for later calls.
                    EffectHash.Add(strHash, InternbufferBITMAP)
                End If
            End If

        Catch ex As Exception

        Finally
            strHash = Nothing
            If Not brush Is Nothing Then
                brush.Dispose()
                brush = Nothing
            End If
            If Not mG Is Nothing Then
                mG.Dispose()
                mG = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Renders an effect into g. Every style except 2 first lays down col1, then adds gradient
    ''' bands across the bar's thickness: height for angles 0 and 2, width for 1 and 3. Special
    ''' colours take their shades from GetColors, all others from BrightnessColor. Exceptions are
    ''' swallowed, leaving whatever was drawn.
    ''' </summary>
    Public Sub DrawEffectNew(ByRef g As Graphics, ByVal effect As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
        Dim brush As SolidBrush = Nothing

        Try

            brush = New SolidBrush(col1)

            Select Case effect
                ' Style 1: the first and last thirds fade between col1 and BrightnessColor(col2,
                ' 80), and the middle third stays col1.
                Case 1 ' up
                    g.FillRectangle(brush, x, y, w, h)

                    Dim col3 As Color = BrightnessColor(col2, 80)
                    Select Case m_iWinkel
                        Case 0, 2 'links/rechts
                            Gradient(g, x, y, w, h / 3, col1, col3, m_iWinkel)
                            Gradient(g, x, y + CInt(h / 3 * 2), w, (h / 3), col3, col1, m_iWinkel)

                        Case 1, 3 ' unten
                            ' Winkel returns m_iWinkel, so this call passes the same angle as its
                            ' neighbours.
                            Gradient(g, x, y, w / 3, h, col1, col3, Winkel)
                            Gradient(g, x + CInt(w / 3 * 2), y, w / 3, h, col3, col1, m_iWinkel)

                    End Select

                    col3 = Nothing

                ' Style 2 splits the thickness into halves, each with its own gradient pair from
                ' col. The non-special palette has four entries, indexed 0 to 3, and no flat fill
                ' is laid first.
                Case 2 ' outward
                    Dim col() As Color
                    If (IsSpecialColor(col1)) Then
                        col = GetColors(col1, FieldEffect.Metallic_2)
                    Else
                        ReDim col(3)
                        col.SetValue(BrightnessColor(col1, 150), 1)
                        col.SetValue(BrightnessColor(col1, 80), 0)
                        col.SetValue(BrightnessColor(col1, 70), 3)
                        col.SetValue(BrightnessColor(col1, 150), 2)
                    End If
                    Select Case m_iWinkel
                        Case 0, 2 'links/rechts
                            Gradient(g, x, y, w, h / 2, col(0), col(1), m_iWinkel)
                            Gradient(g, x, y + CInt(h / 2), w, (h / 2), col(2), col(3), m_iWinkel)

                        Case 1, 3 ' unten
                            Gradient(g, x, y, w / 2, h, col(0), col(1), m_iWinkel)
                            Gradient(g, x + CInt(w / 2), y, w / 2, h, col(2), col(3), m_iWinkel)
                    End Select

                    col = Nothing

                ' Style 3: the outer thirds fade from col1 to col(0) and back, and the middle
                ' third stays col1.
                Case 3 ' big border
                    g.FillRectangle(brush, x, y, w, h)
                    Dim col() As Color
                    If (IsSpecialColor(col1)) Then
                        col = GetColors(col1, FieldEffect.Metallic_3)
                    Else
                        ReDim col(0)
                        col.SetValue(BrightnessColor(col1, 180), 0)
                    End If
                    Select Case m_iWinkel
                        Case 0, 2 'links/rechts
                            Gradient(g, x, y, w, h / 3, col1, col(0), m_iWinkel)
                            Gradient(g, x, y + CInt(h / 3 * 2), w, (h / 3), col(0), col1, m_iWinkel)

                        Case 1, 3 ' unten
                            Gradient(g, x, y, w / 3, h, col1, col(0), m_iWinkel)
                            Gradient(g, x + CInt(w / 3 * 2), y, w / 3, h, col(0), col1, m_iWinkel)
                    End Select
                    col = Nothing

                ' Style 4: the halves fade from a light to a dark variant and back, meeting in the
                ' middle; for special colours the dark variant is col1 itself.
                Case 4 ' gradient
                    g.FillRectangle(brush, x, y, w, h)
                    Dim col1Light As Color, col1Dark As Color
                    If (IsSpecialColor(col1)) Then
                        Dim col() As Color = GetColors(col1, FieldEffect.Metallic_4)
                        col1Dark = col1
                        col1Light = col(0)
                    Else
                        col1Light = BrightnessColor(col1, 200)
                        col1Dark = BrightnessColor(col1, 60)
                    End If

                    Select Case m_iWinkel
                        Case 0, 2 'links/rechts
                            Gradient(g, x, y, w, h / 2, col1Light, col1Dark, m_iWinkel)
                            Gradient(g, x, y + CInt(h / 2), w, (h / 2), col1Dark, col1Light, m_iWinkel)

                        Case 1, 3 ' unten
                            Gradient(g, x, y, w / 2, h, col1Light, col1Dark, m_iWinkel)
                            Gradient(g, x + CInt(w / 2), y, w / 2, h, col1Dark, col1Light, m_iWinkel)
                    End Select
                    col1Light = Nothing
                    col1Dark = Nothing

                ' Style 5: only the leading third gets a gradient from col1 to a highlight, and
                ' the rest stays flat col1.
                Case 5 ' Glass
                    g.FillRectangle(brush, x, y, w, h)
                    Dim col1Light As Color
                    If (IsSpecialColor(col1)) Then
                        Dim col() As Color = GetColors(col1, FieldEffect.Glass)
                        If col Is Nothing Or col.Length < 1 Then
                        Else
                            col1Light = col(0)
                        End If
                        col = Nothing
                    Else
                        col1Light = BrightnessColor(col1, 200)
                    End If

                    Select Case m_iWinkel
                        Case 0, 2 'links/rechts
                            Gradient(g, x, y, w, h / 3, col1, col1Light, m_iWinkel)
                        Case 1, 3 ' unten
                            Gradient(g, x, y, w / 3, h, col1, col1Light, m_iWinkel)
                    End Select
                    col1Light = Nothing

                ' Effect 0 and any unknown code give a flat col1 fill.
                Case Else ' Flat
                    g.FillRectangle(brush, x, y, w, h)
            End Select

        Catch ex As Exception
        Finally
            If Not brush Is Nothing Then
                brush.Dispose()
                brush = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws this bar into a bitmap belonging to the parent, offset by Left and Top, so it can be
    ''' merged into the parent's image. It first calls Aktualisieren so the drawing uses current
    ''' values. When Transparent is set only the 3D border is drawn. The bar is always painted in
    ''' foreground colours here, and limit lines, grips and overlays are not drawn.
    ''' </summary>
    Public Shadows Sub PaintParent(ByRef m_Bitmap As Bitmap)   'Mo26
        Try
            Dim g As Graphics = Graphics.FromImage(m_Bitmap)

            If Not Transparent Then
                Aktualisieren() 'von wertig nach onlinewerte.. ganz oben

                Dim BalkenRect As Rectangle = BalkenRechteck()
                Dim HGRect As Rectangle = HGRechteck(m_iWinkel, BalkenRect)
                Dim nZustand As Integer = 0

                ' The max limit takes precedence, matching the state index used in OnPaint and
                ' Aktualisieren.
                If m_MaxGWErreicht = True Then
                    nZustand = 2
                ElseIf m_MinGWErreicht = True Then
                    nZustand = 1
                End If

                ' Hintergrund
                DrawEffect(g, HGRect.X + Left, HGRect.Y + Top, HGRect.Width, HGRect.Height, Hintergrundfarben(nZustand), Hintergrundfarben(nZustand))    ' Added: 02

                ' unterscheiden links/rechts balken
                Select Case m_iWinkel
                    ' At angle 1 the bar rectangle reaches past the bottom, so its height minus Y
                    ' is used. Example: height 100 at 30 % gives Y 70 and a painted height of 30.
                    Case 1
                        DrawEffect(g, BalkenRect.X + Left, BalkenRect.Y + Top, BalkenRect.Width, BalkenRect.Height - BalkenRect.Y, Vordergrundfarben(nZustand), Vordergrundfarben(nZustand))
                    Case Else
                        DrawEffect(g, BalkenRect.X + Left, BalkenRect.Y + Top, BalkenRect.Width, BalkenRect.Height, Vordergrundfarben(nZustand), Vordergrundfarben(nZustand))
                End Select

            End If

            ' Border style 1 for input fields, 0 otherwise.
            If Darstellung_3D Then
                If Eingabefeld Then
                    Draw3DBorder(g, Left, Top, Width, Height, 1)
                Else
                    Draw3DBorder(g, Left, Top, Width, Height, 0)
                End If
            End If
            g.Dispose()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Draws the whole control into m_bmpOff and copies it to the screen in one DrawImage call. The
    ''' order matters because later layers cover earlier ones: transparent background, background
    ''' fill, bar, limit lines, 3D border, grip, then status and group overlays. Painting is skipped
    ''' while clearing, during a layer update, or when m_Aktualisieren is False.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        If Clear_Active = True Then Exit Sub
        If BinAmLayerAktualisieren Then Exit Sub
        If m_Aktualisieren = False Then Exit Sub

        Dim g As Graphics = Nothing
        Dim pn As Pen = Nothing
        Dim pnMaxGW As Pen = Nothing
        Dim aktualis As Boolean = False
        ' Static locals in an instance method are kept per instance, so these remember this
        ' control's last position. A move sets aktualis, which fetches the transparent background
        ' again.
        Static OldLeft As Integer = Left
        Static OldTop As Integer = Top

        If OldLeft <> Left Then
            OldLeft = Left
            aktualis = True
        End If

        If OldTop <> Top Then
            OldTop = Top
            aktualis = True
        End If

        ' Grips 7, 8 and 9 suppress the background fill and the bar, leaving only the grip and
        ' overlays.
        Dim _blnYAchse As Boolean = False
        'wenn Grip (YAchse)
        Select Case Grip
            Case 7, 8, 9
                _blnYAchse = True
        End Select

        Try
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            Else
                ' A resized control gets a new bitmap; if creating it fails, drawing falls back to
                ' the screen Graphics.
                If m_bmpOff.Width <> Me.ClientSize.Width Or m_bmpOff.Height <> Me.ClientSize.Height Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing

                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(m_bmpOff)
                    Catch ex As Exception
                        g = e.Graphics
                    End Try
                    aktualis = True
                End If
            End If

            If g Is Nothing Then g = Graphics.FromImage(m_bmpOff)

            'Nur der Parent holt sich das Hintergrundbild.
            If Transparent Then
                ' The background behind a transparent control is fetched only after a move or
                ' resize and reused otherwise.
                If aktualis Then
                    Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If

            If Transparent Then
                If Not (Hintergrundbild Is Nothing) Then
                    ' Copies the part of the parent background at this control's position into the
                    ' client area.
                    g.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                End If
            End If

            Dim BalkenRect As Rectangle = BalkenRechteck()
            Dim HGRect As Rectangle = HGRechteck(m_iWinkel, BalkenRect)
            Dim nZustand As Integer = 0

            If m_MaxGWErreicht = True Then
                nZustand = 2
            ElseIf m_MinGWErreicht = True Then
                nZustand = 1
            End If


            If Transparent = False AndAlso Not _blnYAchse Then
                ' Hintergrund
                DrawEffect(g, HGRect.X, HGRect.Y, HGRect.Width, HGRect.Height, Hintergrundfarben(nZustand), Hintergrundfarben(nZustand))    ' Added: 02
            End If

            ' In the hidden blink phase the bar is painted in background colours, so it
            ' disappears, and no limit lines are drawn.
            If m_BlinkZustand = False Then
                ' Balken
                If Not _blnYAchse Then DrawEffect(g, BalkenRect.X, BalkenRect.Y, BalkenRect.Width, BalkenRect.Height, Hintergrundfarben(nZustand), Hintergrundfarben(nZustand))
            Else
                If Not _blnYAchse Then DrawEffect(g, BalkenRect.X, BalkenRect.Y, BalkenRect.Width, BalkenRect.Height, Vordergrundfarben(nZustand), Vordergrundfarben(nZustand))

                Try
                    'Grenzwertwarnungen zeichnen
                    If m_indicateMinMax Then
                        Dim absBalken As Double
                        ' absBalken is the span from min to max. Example: min -50 and max 150 fall
                        ' into the mixed case, giving 50 + 150 = 200; min 20 and max 120 give 100.
                        If m_MinWert > 0 AndAlso m_MaxWert > 0 Then
                            absBalken = Math.Max(m_MinWert, m_MaxWert) - Math.Min(m_MinWert, m_MaxWert)
                        ElseIf m_MinWert < 0 AndAlso m_MaxWert < 0 Then
                            absBalken = Math.Abs(Math.Min(m_MinWert, m_MaxWert) - Math.Max(m_MinWert, m_MaxWert))
                        Else
                            absBalken = Math.Abs(m_MinWert) + Math.Abs(m_MaxWert)
                        End If
                        ' manchmal ist der Abstand 0
                        '-----------------------------------------------------
                        If absBalken <> 0 Then

                            ' MaxRel holds the lower limit's position and MinRel the upper
                            ' limit's, both as fractions of the bar measured from its start.
                            ' Example: min 0, max 100 and a lower limit of 20 give MaxRel = 1 -
                            ' 80/100 = 0.2, so at angle 0 and width 200 the dashed line sits at x
                            ' 40.
                            Dim MinRel, MaxRel As Double
                            Dim Pos As Integer
                            If MinGWAdresse.BitAnzahl > 0 Then

                                ' A limit on or outside the bounds draws no line.
                                If m_MinGW > m_MinWert AndAlso m_MinGW < m_MaxWert Then
                                    ' Relative Position zum Ende des Balkens berechnen
                                    MaxRel = 1 - (m_MaxWert - m_MinGW) / absBalken

                                    If m_MaxGWErreicht Then
                                        ' The line colour is the RGB inverse of a colour chosen by
                                        ' the current limit state.
                                        pn = New Pen(Color.FromArgb(255 - Vordergrundfarben(2).R, 255 - Vordergrundfarben(2).G, 255 - Vordergrundfarben(2).B))
                                    ElseIf m_MinGWErreicht Then
                                        pn = New Pen(Color.FromArgb(255 - Hintergrundfarben(1).R, 255 - Hintergrundfarben(1).G, 255 - Hintergrundfarben(1).B))
                                    Else
                                        pn = New Pen(Color.FromArgb(255 - Vordergrundfarben(0).R, 255 - Vordergrundfarben(0).G, 255 - Vordergrundfarben(0).B))
                                    End If

                                    pn.DashStyle = DashStyle.Dash
                                    Select Case m_iWinkel
                                        Case 0
                                            Pos = Width * MaxRel
                                            g.DrawLine(pn, Pos, 0, Pos, Height - 1)
                                        Case 1
                                            Pos = Height * MaxRel
                                            ' At angle 1 the bar grows upwards, so the position is
                                            ' measured from the bottom.
                                            g.DrawLine(pn, 0, Height - Pos, Width, Height - Pos)
                                        Case 2
                                            Pos = Width * MaxRel
                                            ' At angle 2 the bar grows from the right, so the
                                            ' position is mirrored.
                                            g.DrawLine(pn, Width - Pos, 0, Width - Pos, Height - 1)
                                        Case 3
                                            Pos = Height * MaxRel
                                            g.DrawLine(pn, 0, Pos, Width, Pos)
                                    End Select
                                End If
                            End If

                            If MaxGWAdresse.BitAnzahl > 0 Then
                                If m_MaxGW > m_MinWert AndAlso m_MaxGW < m_MaxWert Then
                                    MinRel = 1 - (m_MaxWert - m_MaxGW) / absBalken
                                    If m_MaxGWErreicht Then
                                        pnMaxGW = New Pen(Color.FromArgb(255 - Vordergrundfarben(2).R, 255 - Vordergrundfarben(2).G, 255 - Vordergrundfarben(2).B))
                                    ElseIf m_MinGWErreicht Then
                                        pnMaxGW = New Pen(Color.FromArgb(255 - Hintergrundfarben(1).R, 255 - Hintergrundfarben(1).G, 255 - Hintergrundfarben(1).B))
                                    Else
                                        pnMaxGW = New Pen(Color.FromArgb(255 - Hintergrundfarben(0).R, 255 - Hintergrundfarben(0).G, 255 - Hintergrundfarben(0).B))
                                    End If
                                    pnMaxGW.DashStyle = DashStyle.Dash
                                    Select Case m_iWinkel
                                        Case 0
                                            Pos = Width * MinRel
                                            g.DrawLine(pnMaxGW, Pos, 0, Pos, Height - 1)
                                        Case 1
                                            Pos = Height * MinRel
                                            g.DrawLine(pnMaxGW, 0, Height - Pos, Width, Height - Pos)
                                        Case 2
                                            Pos = Width * MinRel
                                            g.DrawLine(pnMaxGW, Width - Pos, 0, Width - Pos, Height - 1)
                                        Case 3
                                            Pos = Height * MinRel
                                            g.DrawLine(pnMaxGW, 0, Pos, Width, Pos)
                                    End Select
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try

            End If

            If Darstellung_3D Then
                ' Input fields get style 1 unless the mouse is down, and grip fields always get
                ' it. Everything else gets style 0, which is also what a pressed grip-less input
                ' field shows.
                If (Eingabefeld And Not bMouseDown) Then
                    Draw3DBorder(Me, g, 1)
                ElseIf Grip > 0 Then
                    '3DBorder einzeichnen
                    Draw3DBorder(Me, g, 1)
                Else
                    Draw3DBorder(Me, g, 0)
                End If
            End If

            'Grip noch zeichnen
            If Grip > 0 Then

                Dim Rect As Rectangle = Nothing
                Dim posCor As Integer = 0
                ' With a 3D border the grip is inset by 2 pixels so it does not cover the border.
                If Darstellung_3D Then posCor = 2
                Select Case Grip
                    Case 1, 2, 7 'Kleiner Schieber 

                        'Nur zeichnen, wenn Maus links Button gedrückt:
                        If Grip = 1 And Not MouseStatus = 1 Then Exit Select
                        ' Small slider: a 10-pixel bar centred on the grip position, with grooves,
                        ' a black outline and a black centre line.
                        Select Case m_iWinkel
                            Case 0, 2 'links/rechts
                                Rect.X = EingabeX - 5
                                Rect.Width = 10
                                Rect.Y = posCor
                                Rect.Height = Height - 2 * posCor - 1
                                g.FillRectangle(Brushes.LightGray, Rect)

                                ' Grooves at offsets -3, 0 and +3 pixels from the grip position.
                                For i As Integer = -3 To 3 Step 3
                                    Rect.X = EingabeX + i
                                    Rect.Width = 1
                                    g.DrawRectangle(Pens.DarkGray, Rect)
                                Next

                                Rect.X = EingabeX - 5
                                Rect.Width = 10
                                g.DrawRectangle(Pens.Black, Rect)

                                Rect.X = EingabeX
                                Rect.Width = 1
                                g.DrawLine(Pens.Black, Rect.X, Rect.Y, Rect.X, Rect.Height)

                            Case 1, 3 'unten/oben
                                Rect.X = posCor
                                Rect.Width = Width - 2 * posCor - 1
                                Rect.Y = EingabeY - 5
                                Rect.Height = 10
                                g.FillRectangle(Brushes.LightGray, Rect)

                                For i As Integer = -3 To 3 Step 3
                                    Rect.Y = EingabeY + i
                                    Rect.Height = 1
                                    g.DrawRectangle(Pens.DarkGray, Rect)
                                Next

                                Rect.Y = EingabeY - 5
                                Rect.Height = 10
                                g.DrawRectangle(Pens.Black, Rect)

                                Rect.Y = EingabeY
                                Rect.Height = 1
                                g.DrawLine(Pens.Black, Rect.X, Rect.Y, Rect.X + Rect.Width, Rect.Y)

                        End Select
                    Case 3, 4, 8 'Breiter Schieber 

                        'Nur zeichnen, wenn Maus links Button gedrückt:
                        If Grip = 3 And Not MouseStatus = 1 Then Exit Select
                        ' Wide slider: a short line at the grip position and two triangles
                        ' pointing inward from opposite edges.
                        Select Case m_iWinkel
                            Case 0, 2
                                Rect.Y = posCor
                                Rect.Height = Height - 2 * posCor - 1

                                Rect.X = EingabeX
                                Rect.Width = 1
                                g.DrawLine(Pens.LightGray, Rect.X, Rect.Y, Rect.X + Rect.Width, Rect.Y)

                                Dim p(2) As Point

                                p(0).Y = Rect.Y
                                p(0).X = EingabeX - 5
                                p(1).Y = Rect.Y
                                p(1).X = EingabeX + 5
                                p(2).Y = Rect.Y + 10
                                p(2).X = EingabeX
                                g.FillPolygon(Brushes.White, p)
                                g.DrawPolygon(Pens.DarkGray, p)

                                p(0).Y = Rect.Height + posCor
                                p(0).X = EingabeX - 5
                                p(1).Y = Rect.Height + posCor
                                p(1).X = EingabeX + 5
                                p(2).Y = Rect.Height - 10 + posCor
                                p(2).X = EingabeX
                                g.FillPolygon(Brushes.White, p)
                                g.DrawPolygon(Pens.DarkGray, p)
                            Case 1, 3 'unten/oben
                                Rect.X = posCor
                                Rect.Width = Width - 2 * posCor - 1


                                Rect.Y = EingabeY
                                Rect.Height = 1
                                g.DrawLine(Pens.LightGray, Rect.X, Rect.Y, Rect.X + Rect.Width, Rect.Y)

                                Rect.Y = EingabeY - 5
                                Rect.Height = 10
                                Dim p(2) As Point
                                p(0).Y = EingabeY - 5
                                p(0).X = Rect.X
                                p(1).Y = EingabeY + 5
                                p(1).X = Rect.X
                                p(2).Y = EingabeY
                                p(2).X = Rect.X + 10
                                g.FillPolygon(Brushes.White, p)
                                g.DrawPolygon(Pens.DarkGray, p)

                                p(0).Y = EingabeY - 5
                                p(0).X = Rect.X + Rect.Width + posCor
                                p(1).Y = EingabeY + 5
                                p(1).X = Rect.X + Rect.Width + posCor
                                p(2).Y = EingabeY
                                p(2).X = Rect.Width - 10
                                g.FillPolygon(Brushes.White, p)
                                g.DrawPolygon(Pens.DarkGray, p)
                        End Select
                    Case 5, 6, 9   'Drehregler 

                        'Nur zeichnen, wenn Maus links Button gedrückt:
                        If Grip = 5 And Not MouseStatus = 1 Then Exit Select
                        ' Knob: a box three quarters of the available thickness, with a length of
                        ' that thickness divided by 1.4, plus a grey handle with a black line at
                        ' the grip position. Example: height 40 with a 3D border leaves 36; 36/4 =
                        ' 9 and 9 x 3 = 27, so the box is 27 high and 27/1.4, about 19, wide.
                        Select Case m_iWinkel
                            Case 0, 2
                                Dim _wH As Integer = CInt((Height - 2 * posCor) / 4) * 3
                                Dim _wW As Integer = _wH / 1.4

                                Rect.Y = (Height - _wH) / 2
                                Rect.X = EingabeX - CInt(_wW / 2)
                                Rect.Width = _wW
                                Rect.Height = _wH

                                g.FillRectangle(Brushes.LightGray, Rect)
                                Draw3DBorder(g, Rect.X, Rect.Y, Rect.Width, Rect.Height, 1)

                                Rect.Height = _wH - 4
                                Rect.Width = _wW / 4
                                Rect.Y = CInt((Height - _wH) / 2) + posCor
                                Rect.X = EingabeX - CInt(Rect.Width / 2) - CInt(posCor / 2)
                                g.FillRectangle(Brushes.Gray, Rect)
                                g.DrawLine(Pens.LightGray, EingabeX - 1, Rect.Y, EingabeX - 1, Rect.Y + Rect.Height)
                                g.DrawLine(Pens.Black, EingabeX, Rect.Y, EingabeX, Rect.Y + Rect.Height)

                            Case 1, 3 'unten/oben
                                Dim _wW As Integer = CInt((Width - 2 * posCor) / 4) * 3
                                Dim _wH As Integer = _wW / 1.4

                                Rect.Y = EingabeY - CInt(_wH / 2)
                                Rect.X = (Width - _wW) / 2
                                Rect.Width = _wW
                                Rect.Height = _wH

                                g.FillRectangle(Brushes.LightGray, Rect)
                                Draw3DBorder(g, Rect.X, Rect.Y, Rect.Width, Rect.Height, 1)

                                Rect.Height = _wH / 4
                                Rect.Y = EingabeY - CInt(Rect.Height / 2)
                                Rect.X = Rect.X + 2
                                Rect.Width = Rect.Width - 4
                                g.FillRectangle(Brushes.Gray, Rect)
                                Rect.Y = EingabeY
                                g.DrawLine(Pens.Black, Rect.X, Rect.Y, Rect.X + Rect.Width, Rect.Y)
                                g.DrawLine(Pens.LightGray, Rect.X, Rect.Y - 1, Rect.X + Rect.Width, Rect.Y - 1)

                        End Select

                End Select
            End If

            ' A configured status address draws the inactive overlay.
            If StatusAdresse.BitAnzahl > 0 Then
                DrawInactive(g)
            End If

            ' Overlays come after the grip so they sit over the bar and grip.
            If ValueIsInvalid() Then DrawInvalidOnlineValue(g, Me.Width, Me.Height, Me.ForeColor)

            If IsCurrentInputField() AndAlso Not bMouseDown Then DrawInputFrame(g, Me.Width, Me.Height)

            ' In group edit mode, eligible input fields are marked with style 0 when not chosen
            ' and 2 when chosen. Outside that mode, a chosen field or an active group rectangle
            ' draws style 1.
            If glb_GroupEditMode Then
                If Eingabefeld AndAlso Not FieldgroupableBlocked Then
                    If Not GroupMode_Choosen Then
                        DrawGrouped(g, 0)
                    Else
                        DrawGrouped(g, 2)
                    End If
                End If
            End If

            If Not glb_GroupEditMode AndAlso GroupMode_Choosen Then
                DrawGrouped(g, 1)
            End If

            If GroupMode_Rectangle Then
                DrawGrouped(g, 1)
            End If
            ' Only now does the finished image reach the screen, in a single copy.
            e.Graphics.DrawImage(m_bmpOff, 0, 0)

        Catch ex As Exception
        Finally
            ' Disposes the bitmap's Graphics and both limit pens, also after an exception.
            If Not g Is Nothing Then
                g.Dispose()
                g = Nothing
            End If
            If Not pn Is Nothing Then
                pn.Dispose()
                pn = Nothing
            End If
            If Not pnMaxGW Is Nothing Then
                pnMaxGW.Dispose()
                pnMaxGW = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Left empty so no separate erase is painted; OnPaint draws into the off-screen bitmap and
    ''' copies the result once.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        'nichts 
    End Sub


    ''' <summary>
    ''' Reads a 32-bit address as real or integer, depending on the variable type VDF records for
    ''' it.
    ''' </summary>
    Private Function Lese32(ByVal pv As PVADR) As Double
        If VDF(pv.GR, pv.PV).VariablenTyp = VDF_VarTypen.VDF_REAL Then
            Lese32 = LesePV32Real(pv)
        Else
            Lese32 = LesePV32(pv)
        End If
    End Function


    ''' <summary>
    ''' Refreshes from the process values and triggers a repaint only when something changed. It
    ''' reads value, bounds and limits, scales the value by Faktor and Offset, fills default bounds
    ''' for unset addresses, clamps and rounds. It then recomputes m_Prozent, the limit flags,
    ''' blinking and the grip position. MouseLosgelassen and PaintParent call it directly.
    ''' </summary>
    Public Overrides Sub Aktualisieren()

        ' Wird benötigt, to call OnClick, (if check condition fullfilled)
        If m_callOnClick Then
            ' A click stored by ProcessUpEvent is raised only once every mouse button is up.
            If MouseButtons = MouseButtons.None Then
                m_callOnClick = False
                MyBase.OnClick(m_mouseEventArgs)
            End If
        End If


        Try
            ' Alle Werte Einlesen
            Dim WertMax As Double = 0
            Dim WertMin As Double = 0
            Dim WertID As Double
            Dim Wertmaxgw, Wertmingw As Double
            ' Ist die PV Adresse eine 16 oder 32 Bit Adresse ?
            If PVADResse.BitAnzahl < 32 Then
                ' Alle Werte aus PV's einlesen
                WertID = LesePVA(PVADResse)
                WertMax = LesePVA(MaxAdresse)
                WertMin = LesePVA(MinAdresse)
                Wertmingw = LesePVA(MinGWAdresse)
                Wertmaxgw = LesePVA(MaxGWAdresse)
            Else
                Select Case Darstellung

                    Case 1 'float
                        ' Darstellung Float
                        WertID = Int64ToSingle(LesePVA(PVADResse))
                        WertMax = Int64ToSingle(LesePVA(MaxAdresse))
                        WertMin = Int64ToSingle(LesePVA(MinAdresse))
                        Wertmingw = Int64ToSingle(LesePVA(MinGWAdresse))
                        Wertmaxgw = Int64ToSingle(LesePVA(MaxGWAdresse))

                        ' For float the main value is read again as a real, replacing the
                        ' conversion above. The other four keep their Int64ToSingle result when
                        ' their address is 16 bits or narrower.
                        WertID = LesePV32Real(PVADResse)
                        If MinAdresse.BitAnzahl <= 16 Then
                        Else
                            WertMin = LesePV32Real(MinAdresse)
                        End If
                        If MaxAdresse.BitAnzahl <= 16 Then
                        Else
                            WertMax = LesePV32Real(MaxAdresse)
                        End If
                        If MinGWAdresse.BitAnzahl <= 16 Then
                        Else
                            Wertmingw = LesePV32Real(MinGWAdresse)
                        End If
                        If MaxGWAdresse.BitAnzahl <= 16 Then
                        Else
                            Wertmaxgw = LesePV32Real(MaxGWAdresse)
                        End If

                    Case Else
                        ' Darstellung INT
                        WertID = LesePVA(PVADResse)
                        WertMax = LesePVA(MaxAdresse)
                        WertMin = LesePVA(MinAdresse)
                        Wertmingw = LesePVA(MinGWAdresse)
                        Wertmaxgw = LesePVA(MaxGWAdresse)

                        ' Darstellung 2 treats the value as unsigned: a negative reading has 2^32
                        ' added, so -1 becomes 4294967295.
                        If Darstellung = 2 Then WertID = Convert.ToUInt32(If(WertID < 0, WertID + 4294967296.0, WertID))
                End Select
            End If

            ' Offset und Faktor miteinbeziehen, um Wert anzuzeigen
            WertID = WertID * Faktor + Offset

            ' Only the limits are scaled here, by Faktor alone; Faktor 0 or 1 leaves them
            ' unchanged. Bounds read from addresses are scaled the same way below.
            If NebenAdressenBerechnung Then
                If Not Faktor = 0 And Not Faktor = 1 Then
                    Wertmingw = Wertmingw * Faktor
                    Wertmaxgw = Wertmaxgw * Faktor
                End If
            End If

            ' With no max address the bound comes from the data width: 32767 for 16 bits, the
            ' largest Single for 32-bit float, 2147483647 for 32-bit integer, and 2^bits - 1 for
            ' other widths (255 for 8 bits). The value is clamped only against a configured bound.
            If MaxAdresse.BitAnzahl = 0 Then
                If PVADResse.BitAnzahl = 16 Then
                    WertMax = 32767 '&H7FFF
                ElseIf PVADResse.BitAnzahl = 32 Then
                    If Darstellung = 1 Then ' FLOAT
                        WertMax = 3.4028234663852886E+38
                    Else ' INT
                        WertMax = 2147483647 '&H7FFFFFFF
                    End If
                Else
                    WertMax = (2 ^ (PVADResse.BitAnzahl)) - 1
                End If
            Else
                ' Faktor miteinbeziehen, um Wert anzuzeigen
                If NebenAdressenBerechnung Then
                    If Not Faktor = 0 And Not Faktor = 1 Then
                        WertMax = WertMax * Faktor
                    End If
                End If

                If WertID > WertMax Then WertID = WertMax

            End If

            ' Lower defaults: -32768, the negative largest Single, -2147483648, or 0 for other
            ' widths.
            If MinAdresse.BitAnzahl = 0 Then
                If PVADResse.BitAnzahl = 16 Then
                    WertMin = -32768 '&H8000
                ElseIf PVADResse.BitAnzahl = 32 Then
                    If Darstellung = 1 Then
                        WertMin = -3.4028234663852886E+38
                    Else
                        WertMin = -2147483648 '&H80000000
                    End If
                Else
                    WertMin = 0
                End If
            Else
                ' Faktor miteinbeziehen, um Wert anzuzeigen
                If NebenAdressenBerechnung Then
                    If Not Faktor = 0 And Not Faktor = 1 Then
                        WertMin = WertMin * Faktor
                    End If
                End If
                If WertID < WertMin Then WertID = WertMin
            End If
            ' Rounds value and bounds to the number of decimal places GetNachkommastellen reports
            ' for Faktor; Faktor 0 or 1 skips rounding.
            If Not Faktor = 1 AndAlso Not Faktor = 0 Then
                Dim digitNum As Integer = GetNachkommastellen(CDbl(Faktor))
                If digitNum > 0 Then
                    WertID = Math.Round(WertID, digitNum)
                    WertMin = Math.Round(WertMin, digitNum)
                    WertMax = Math.Round(WertMax, digitNum)
                End If
            End If
            ' Änderungen oder zur Anzeige übernehmen

            '4.6.2008'
            m_bAktualisieren = (WertID <> m_PVWert) Or (WertMax <> Me.m_MaxWert) Or (WertMin <> Me.m_MinWert) _
             Or (Wertmaxgw <> Me.m_MaxGW) Or (Wertmingw <> Me.m_MinGW) Or (WertID <> Me.m_PVWert) Or m_bAktualisieren


            ' The change test above ORs in the old flag, so a pending redraw survives; a change in
            ' the invalid-value state also forces one.
            If ValueIsInvalid_Changed Then
                m_bAktualisieren = True
            End If

            If m_bAktualisieren = True Then
                ' Percent = (value - min) * 100 / (max - min). Example: min 0, max 200 and value
                ' 50 give 25. An empty span gives 0.
                Dim Differenz As Double = WertMax - WertMin
                If Differenz <> 0 Then
                    m_Prozent = (WertID - WertMin) * 100 / Differenz
                Else
                    m_Prozent = 0
                End If

                ' Max is tested before min, so when both hold, the min state wins. A limit whose
                ' address has no bits is ignored.
                m_MinGWErreicht = False
                m_MaxGWErreicht = False

                If m_MaxGWAdr.BitAnzahl > 0 And WertID > Wertmaxgw Then 'bei welcher Pixelposition befindet sich Maximalwarnwert
                    m_MaxGWErreicht = True
                    m_MinGWErreicht = False
                End If

                If m_MinGWAdr.BitAnzahl > 0 And WertID < Wertmingw Then 'bei welcher Pixelposition befindet sich Minimalwarnwert

                    m_MinGWErreicht = True
                    m_MaxGWErreicht = False
                End If

                ' The scaled, clamped and rounded values become the state that OnPaint and the
                ' step keys use.
                m_PVWert = WertID
                m_MinGW = Wertmingw
                m_MaxGW = Wertmaxgw
                m_MinWert = WertMin
                m_MaxWert = WertMax

                ' Neuzeichnen erzwingen
                Dim state As Integer = 0

                If m_MaxGWErreicht Then
                    state = 2
                ElseIf m_MinGWErreicht Then
                    state = 1
                End If

                ' FüNull is a bit mask of states that blink: bit 0 normal, bit 1 lower limit, bit
                ' 2 upper limit. For example, 4 blinks only above the upper limit.
                If (Me.FüNull And CLng(2 ^ state)) Then
                    Me.BlinkenEinAus(True)
                Else
                    Me.BlinkenEinAus(False)
                End If

                ' The grip follows the value here, so a value change during a drag moves the grip
                ' back to the value's position.
                If Grip > 0 Then
                    '------Eingabeposi neu berechnen:
                    Select Case Winkel
                        Case 0 'links
                            ' Example: width 200 at 25 % puts the grip at x 50, centred
                            ' vertically.
                            EingabeX = Width * (m_Prozent / 100)
                            EingabeY = Height / 2
                        Case 1  'oben
                            EingabeX = Width / 2
                            EingabeY = Height - Height * (m_Prozent / 100)
                        Case 2      'rechts
                            EingabeX = Width - Width * (m_Prozent / 100)
                            EingabeY = Height / 2
                        Case 3      'unten
                            EingabeX = Width / 2
                            EingabeY = Height * (m_Prozent / 100)
                    End Select
                End If
                ' Returning here leaves m_bAktualisieren True, so the next call repeats the
                ' redraw.
                If BinAmLayerAktualisieren Then Exit Sub
                Invalidate()

                m_bAktualisieren = False

            End If

        Catch
        End Try

    End Sub


    '20140318
    Public Overrides ReadOnly Property Blinken() As Boolean
        Get
            Return m_Blinken
        End Get
    End Property

    ''' <summary>
    ''' Turning blinking off also forces the visible phase, so a bar that stopped in its hidden
    ''' phase is shown again. Turning it on only sets the flag; the toggling is done by
    ''' BlinkzustandWechseln.
    ''' </summary>
    Protected Overrides Sub BlinkenEinAus(ByVal EinAus As Boolean)

        If EinAus = False Then
            m_Blinken = False
            If Not m_BlinkZustand Then
                BlinkzustandWechseln()
            End If
        Else
            m_Blinken = True
        End If

    End Sub

    Public Sub New()       'Mo27
        MyBase.New()

        ' Applies the current Blinken state; when it is off, this sets m_BlinkZustand to True, so
        ' the first paint shows the bar.
        BlinkenEinAus(Blinken)

    End Sub

    ''' <summary>
    ''' Flips the blink phase and invalidates only the current bar rectangle.
    ''' </summary>
    Public Overrides Sub BlinkzustandWechseln() 'Mo06

        m_BlinkZustand = Not m_BlinkZustand

        Dim BalkenRect As Rectangle = BalkenRechteck()

        Invalidate(BalkenRect)
    End Sub


    ''' <summary>
    ''' Releases the off-screen bitmap and the control's region; the base Dispose runs in Finally
    ''' even if that fails.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If Not (m_bmpOff Is Nothing) Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
            End If

            ' REGION Löschen:
            '---------------------------------------------------------
            DeleteRegion(Me, RGN)
            '---------------------------------------------------------
        Catch ex As Exception
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


    '------------------------------------------------------------------------------------
    'Analogbalken:        --->   Grip Operationen  
    '------------------------------------------------------------------------------------

    Private Sub CAnalogbalken_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only grip fields react: numpad plus and minus step by StepWidth.
        If m_grip > 0 Then
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Add ' +
                    Me.IncreaseValue()
                Case System.Windows.Forms.Keys.Subtract ' -
                    Me.DecreaseValue()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Losing focus ends any drag and commits the current Prozent through MouseLosgelassen; without
    ''' a drag, that is the percentage Aktualisieren last computed.
    ''' </summary>
    Private Sub CAnalogbalken_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Try
            If Grip <> 0 Then
                MouseStatus = 0
                MouseLosgelassen()

                Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Steps the displayed value up by StepWidth, capped at m_MaxWert. It converts the result back
    ''' to raw units by subtracting Offset and dividing by Faktor, then writes it by width: 16-bit,
    ''' real, or two 16-bit halves. Example: value 95, step 10 and max 100 give 100, and with Offset
    ''' 0 and Faktor 0.5 it writes 200. m_PVWert is not changed here; the display follows on the
    ''' next Aktualisieren.
    ''' </summary>
    Private Sub IncreaseValue()
        Dim v As Double
        Dim h1 As Short, l1 As Short

        Try
            If m_stepWidth = 0 Then Exit Sub

            If Me.m_PVWert + Me.m_stepWidth <= Me.m_MaxWert Then
                v = Me.m_PVWert + Me.m_stepWidth
            Else
                v = Me.m_MaxWert
            End If

            ' When the value is already at the bound, nothing is written.
            If v <> Me.m_PVWert Then
                v = v - Offset
                If Not Faktor = 0 AndAlso Not Faktor = 1 Then v /= Faktor
                If PVADResse.BitAnzahl <= 16 Then
                    SchreibePV16(v, Me.PVADResse, -1)
                Else
                    If Darstellung = 1 Then 'float
                        SchreibePVReal(v, Me.PVADResse)
                    Else 'int
                        Int32ToInt16(v, h1, l1)
                        SchreibePV32(h1, l1, Me.PVADResse)
                    End If
                End If
                Invalidate()

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of IncreaseValue: steps down, is capped at m_MinWert, and writes the same way.
    ''' </summary>
    Private Sub DecreaseValue()
        Dim v As Double
        Dim h1 As Short, l1 As Short
        Try
            If m_stepWidth = 0 Then Exit Sub

            If Me.m_PVWert - m_stepWidth >= Me.m_MinWert Then
                v = Me.m_PVWert - m_stepWidth
            Else
                v = Me.m_MinWert
            End If

            If v <> Me.m_PVWert Then
                v = v - Offset
                If Not Faktor = 0 AndAlso Not Faktor = 1 Then v /= Faktor
                If PVADResse.BitAnzahl <= 16 Then
                    SchreibePV16(v, Me.PVADResse, -1)
                Else
                    If Darstellung = 1 Then
                        SchreibePVReal(v, Me.PVADResse)
                    Else
                        Int32ToInt16(v, h1, l1)
                        SchreibePV32(h1, l1, Me.PVADResse)
                    End If
                End If
                Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    '------------------------------------------------------------------------------------
    'Analogbalken:        --->   Kein Grip -> Mausoperationen  
    '------------------------------------------------------------------------------------

    Private Sub MyLostFocus()

        ' Called when a drag leaves the control. The grip goes back to the value's position, and
        ' an armed drag commits the last in-bounds Prozent before MouseStatus is cleared.
        If Grip > 0 Then


            '------Eingabeposi neu berechnen:
            Select Case Winkel
                Case 0 'links
                    EingabeX = Width * (m_Prozent / 100)
                    EingabeY = Height / 2
                Case 1  'oben
                    EingabeX = Width / 2
                    EingabeY = Height - CInt(Height * (m_Prozent / 100))
                Case 2      'rechts
                    EingabeX = Width - CInt(Width * (m_Prozent / 100))
                    EingabeY = Height / 2
                Case 3      'unten
                    EingabeX = Width / 2
                    EingabeY = Height * (m_Prozent / 100)

            End Select

        End If


        If MouseStatus = 1 Then
            MouseLosgelassen()
        End If

        MouseStatus = 0

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        ' When a touch handler has already processed this press, the mouse event is skipped once
        ' and the flag reset, so the press is not handled twice.
        If TouchDownHandled = False Then
            ProcessDownEvent(e)
        Else
            TouchDownHandled = False
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()
        ' Releasing an armed grip drag commits the dragged value.
        If MouseStatus = 1 AndAlso TouchUpHandled = False Then ProcessUpEvent(e)
        ' The touch flag is reset on every mouse-up, whether or not it skipped the drag commit.
        TouchUpHandled = False

        ' Clears the pressed state so the border returns to its normal style.
        If bMouseDown Then
            bMouseDown = False
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' Grip input fields ignore mouse movement entirely in group edit mode, unless they are
        ' blocked from grouping.
        If Eingabefeld AndAlso Grip > 0 Then
            If glb_GroupEditMode AndAlso Not FieldgroupableBlocked Then Exit Sub
        End If

        ' Global pointer position in parent coordinates, with buttons as the bit values 1, 2 and
        ' 4.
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

        ' Same touch deduplication as in OnMouseDown.
        If Not TouchMoveHandled Then
            ProcessMoveEvent(e)
        Else
            TouchMoveHandled = False
        End If
    End Sub

    Public Overrides Sub ProcessDownEvent(e As MouseEventArgs)
        ' In group edit mode, a click on a grip input field toggles its group selection instead of
        ' acting as input.
        If Eingabefeld AndAlso Grip > 0 Then
            If glb_GroupEditMode AndAlso Not FieldgroupableBlocked Then
                GroupMode_Choosen = Not GroupMode_Choosen
                If GroupMode_Choosen AndAlso FieldgroupableBlocked Then GroupMode_Choosen = False
                Invalidate()
                Exit Sub
            End If
        End If

        ' Records the press and makes this the current input field; only grip-less fields repaint
        ' at once to show the pressed border.
        SetMouseDownStatus()
        If Me.Eingabefeld Then
            fr.AktuellesEingabeFeld = Feldnummer
            bMouseDown = True
            If Grip = 0 Then
                Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drives the drag. The first move with the left button arms it after any password check, and
    ''' later moves set the grip to the pointer and Prozent from BerechneProzent. A move without the
    ''' left button commits, and leaving the client area commits through MyLostFocus.
    ''' </summary>
    Public Overrides Sub ProcessMoveEvent(e As MouseEventArgs)
        Try
            If Eingabefeld AndAlso Grip > 0 Then
                If glb_GroupEditMode AndAlso Not FieldgroupableBlocked Then Exit Sub
            End If

            If Me.Eingabefeld AndAlso Me.IsEnabled() Then
                If Grip > 0 AndAlso Grip <= 10 Then

                    If MouseStatus = 1 And e.Button = Windows.Forms.MouseButtons.Left Then
                        EingabeX = e.X
                        EingabeY = e.Y
                        ' Any coordinate outside 0..Width or 0..Height ends the drag through
                        ' MyLostFocus, which commits the last in-bounds position.
                        If EingabeX < 0 Then
                            MyLostFocus()
                            Exit Sub
                        End If
                        If EingabeX > Width Then
                            MyLostFocus()
                            Exit Sub
                        End If
                        If EingabeY < 0 Then
                            MyLostFocus()
                            Exit Sub
                        End If
                        If EingabeY > Height Then
                            MyLostFocus()
                            Exit Sub
                        End If


                        ' BerechneProzent already returns 0 to 1, so Prozent ends up within
                        ' 0..100.
                        Prozent = BerechneProzent() * 100
                        If Prozent > 100 Then Prozent = 100
                        If Prozent < 0 Then Prozent = 0

                        Invalidate()
                    Else

                        If e.Button = Windows.Forms.MouseButtons.Left Then
                            ' With password management on, a field that has a password starts a
                            ' drag only when the user has that right.
                            If Me.Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
                                If Not fr.BerechtigungVorhanden(Me.Passwort) Then
                                    Exit Sub
                                End If
                            End If
                            MouseStatus = 1
                            Invalidate()
                        Else
                            ' The left button is no longer held while armed, so the drag is
                            ' committed.
                            If MouseStatus = 1 Then
                                MouseStatus = 0
                                MouseLosgelassen()
                                Invalidate()
                            End If
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Handles release. A grip-less input field defers its click to Aktualisieren if the release is
    ''' inside the control; a grip field ends the drag and commits through MouseLosgelassen.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(e As MouseEventArgs)
        Try
            If Eingabefeld AndAlso Grip > 0 Then
                If glb_GroupEditMode AndAlso Not FieldgroupableBlocked Then Exit Sub
            End If

            ' Für MouseCoord Dialog Info 
            ModGlobal.SetzeSystemEreignisMaustaste(e) 'Mo26Switch ?
            SetMouseUpStatus()

            If Me.IsEnabled() Then
                If Grip = 0 Then
                    If Me.Eingabefeld Then
                        ' A release outside the client area does not count as a click.
                        If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height Then
                            Me.m_mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                            Me.m_callOnClick = True
                        End If
                    End If
                Else

                    MouseStatus = 0
                    MouseLosgelassen()
                End If
            End If

            If bMouseDown Then
                bMouseDown = False
                Invalidate()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Turns the grip position into a fraction 0..1 along the bar, according to the angle. Example:
    ''' angle 1, height 80 and Y 20 give (80 - 20) / 80 = 0.75.
    ''' </summary>
    Function BerechneProzent() As Double
        Dim Prozent As Double = 0

        Select Case m_iWinkel
            Case 0 ' Rechts
                Prozent = EingabeX / Width
            Case 2 ' Links
                Prozent = (Width - EingabeX) / Width
            Case 1 ' Oben
                Prozent = (Height - EingabeY) / Height
            Case 3 ' Unten
                Prozent = EingabeY / Height
        End Select

        If Prozent < 0 Then Prozent = 0
        If Prozent > 1 Then Prozent = 1
        Return Prozent
    End Function


    ''' <summary>
    ''' Commits the grip position. It maps Prozent back onto the bounds, removes Offset and Faktor,
    ''' writes the raw value to the process variable, notifies the input and group logic, and calls
    ''' Aktualisieren to redisplay.
    ''' </summary>
    Sub MouseLosgelassen()   'maus_up    
        Try
            Dim Skala As Double
            Dim Wert As Double
            Dim MaxWert As Double
            Dim MinWert As Double
            Dim prozentPos As Double
            prozentPos = Prozent / 100

            ' Unset bounds take the same width-based defaults as Aktualisieren; set bounds use
            ' m_MaxWert and m_MinWert, which are in display units.
            If Me.MaxAdresse.BitAnzahl = 0 Then
                If Me.PVADResse.BitAnzahl = 16 Then
                    MaxWert = 32767
                ElseIf Me.PVADResse.BitAnzahl = 32 Then
                    If Darstellung = 1 Then
                        'Float
                        MaxWert = 3.4028234663852886E+38
                    Else
                        'INT
                        MaxWert = 2147483647
                    End If
                Else
                    MaxWert = CInt(2 ^ (Me.PVADResse.BitAnzahl)) - 1
                End If
            Else
                MaxWert = m_MaxWert
            End If

            If Me.MinAdresse.BitAnzahl = 0 Then
                If Me.PVADResse.BitAnzahl = 16 Then
                    MinWert = -32768
                ElseIf Me.PVADResse.BitAnzahl = 32 Then
                    If Darstellung = 1 Then
                        MinWert = -3.4028234663852886E+38
                    Else
                        MinWert = -2147483648
                    End If
                Else
                    MinWert = 0
                End If
            Else
                MinWert = m_MinWert
            End If


            ' All three branches compute MaxWert - MinWert, since adding MinWert * -1 subtracts
            ' it.
            Skala = 0
            If MinWert < 0 Then
                If MaxWert < 0 Then
                    Skala = MaxWert - MinWert
                Else
                    Skala = MaxWert + MinWert * -1
                End If
            Else
                Skala = MaxWert - MinWert
            End If

            ' Example: min 0, max 200 and Prozent 25 give 50; with Offset 10 and Faktor 2 the raw
            ' value is (50 - 10) / 2 = 20.
            Wert = (Skala * prozentPos)
            Wert = MinWert + Wert
            Wert = Wert - Offset '--->0101


            If Not Faktor = 0 Then
                If Not Faktor = 1 Then
                    Wert /= Faktor
                End If
            End If

            Dim bArrayItem As Boolean = False

            ' Variable type 8 routes the write through the array-item path instead of a plain PV
            ' write.
            Select Case VDF(Me.PVADResse.GR, Me.PVADResse.PV).VariablenTyp
                Case 8
                    bArrayItem = True
            End Select

            If bArrayItem Then
                Dim h1 As Short, l1 As Short
                If Me.PVADResse.BitAnzahl <= 16 Then
                    cScriptVdf.WriteArrayItem(Me.PVADResse.GR, Me.PVADResse.PV, ArrayItem, CInt(Wert))
                End If

                ' A 32-bit value is split into two 16-bit halves in consecutive items: h1 at
                ' ArrayItem and l1 at ArrayItem + 1.
                If Me.PVADResse.BitAnzahl = 32 Then
                    Int32ToInt16(Wert, h1, l1)
                    cScriptVdf.WriteArrayItem(Me.PVADResse.GR, Me.PVADResse.PV, ArrayItem, CInt(h1))
                    cScriptVdf.WriteArrayItem(Me.PVADResse.GR, Me.PVADResse.PV, ArrayItem + 1, CInt(l1))
                End If
            Else

                Dim h1 As Short, l1 As Short
                ' Same width rules as IncreaseValue: 16-bit write, real for float, otherwise two
                ' 16-bit halves.
                If Me.PVADResse.BitAnzahl <= 16 Then
                    SchreibePV16(Wert, Me.PVADResse, -1)
                Else
                    If Darstellung = 1 Then
                        SchreibePVReal(Wert, Me.PVADResse)
                    Else
                        Int32ToInt16(Wert, h1, l1)
                        SchreibePV32(h1, l1, Me.PVADResse)
                    End If
                End If
            End If

            EingabeErfolgt(Me.Feldnummer)

            ' In active group mode the group receives the previous value before OldValue takes the
            ' new raw one.
            If glb_GroupActiveMode Then
                If Not FieldgroupableBlocked Then
                    fr.SetGroupListValues(Me, Me.OldValue)
                    OldValue = Wert
                End If
            End If

            If GLB_GroupFieldsSimple AndAlso Not FieldgroupableBlocked Then
                fr.SetGroupRectList(Me)
            End If

            ' Reads the process values again so the bar, limits and grip are recomputed after the
            ' write.
            Aktualisieren()

        Catch
        End Try
    End Sub

End Class
