' Draws a pointer gauge. Aktualisieren reads the process value and its limits and invalidates the
' control when any of them changed. OnPaint draws a triangular pointer whose angle follows the
' value's position between m_MinWert and m_MaxWert, with AnzeigeTyp choosing the pivot and whether
' the arc is a quarter, half or full circle. All painting goes into the offscreen bitmap m_bmpOff:
' the background section, the optional symbol from Symbole(0), the pointer, a 3D border and status
' overlays. The finished bitmap is copied to the screen in one step, and OnPaintBackground is left
' empty so the screen is not erased before that copy.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic


Imports AlphaImaging


Public Class CKreisZeiger
    Inherits CSteuerelement

    Private m_3DDarstellung As Boolean
    ''' <summary>
    ''' 1 and 2 give quarter arcs from the bottom corners, 3 to 5 give half arcs, and any other
    ''' value gives a full circle around the center.
    ''' </summary>
    Private m_AnzeigeTyp As Byte      ' Anzeigeform 

    ''' <summary>
    ''' Percentage of the radius left empty around the pivot; the pointer base starts there.
    ''' </summary>
    Private m_UnsichtbarerBereich As Byte
    Private m_Zeigerlänge As Integer       ' Länge des Zeigers
    Private m_ZeigerBreite As Integer       ' Breite des Zeigers

    Private m_Winkel As Byte
    Private m_Symbole(0) As Object
    Private m_MinWert As Short        ' Zahlenwert für den Skalenanfang
    Private m_MaxWert As Short        ' Zahlenwert für das Skalenende
    ''' <summary>
    ''' Offscreen image in which the whole control is composed; it is recreated when the client size
    ''' changes.
    ''' </summary>
    Private m_bmpOff As Bitmap
    Private m_bmpParent As Bitmap
    Private ticks As Long
    Private m_Location As Point
    Private m_Size As Size

    ''' <summary>
    ''' Only element 0 is drawn, and only if it is a Bitmap or an IImage. An empty array makes
    ''' OnPaint throw and show its error display.
    ''' </summary>
    Public Property Symbole() As Object()
        Get
            Return m_Symbole
        End Get
        Set(ByVal Value() As Object)
            m_Symbole = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters of these display properties repaint at once. Zeigerlänge, Zeigerbreite and
    ''' UnsichtbarerBereich take effect on the next repaint.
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

    Public Property AnzeigeTyp() As Byte
        Get
            Return m_AnzeigeTyp
        End Get
        Set(ByVal Value As Byte)
            m_AnzeigeTyp = Value
            Invalidate()
        End Set
    End Property

    Public Property Winkel() As Byte
        Get
            Return m_Winkel
        End Get
        Set(ByVal Value As Byte)
            m_Winkel = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Used as the radius only when it lies between the hidden part and the full radius; otherwise
    ''' the full radius applies.
    ''' </summary>
    Public Property Zeigerlänge() As Integer
        Get
            Return m_Zeigerlänge
        End Get
        Set(ByVal Value As Integer)
            m_Zeigerlänge = Value
        End Set
    End Property
    ''' <summary>
    ''' OnPaint clamps this to 0..15 and uses it as the half-width of the pointer base. Above 4, a
    ''' black outline is drawn.
    ''' </summary>
    Public Property Zeigerbreite() As Integer
        Get
            Return m_ZeigerBreite
        End Get
        Set(ByVal Value As Integer)
            m_ZeigerBreite = Value
        End Set
    End Property
    Public Property UnsichtbarerBereich() As Byte
        Get
            Return m_UnsichtbarerBereich
        End Get
        Set(ByVal Value As Byte)
            m_UnsichtbarerBereich = Value
        End Set
    End Property

    Dim pr_Offset_Array As Integer = 0

    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array

        End Get
        Set(ByVal Value As Integer)
            ' Negative offsets are stored as 0.
            If Value < 0 Then Value = 0
            pr_Offset_Array = Value
        End Set
    End Property

    Public Overrides Sub Aktualisieren()
        Try

            ' Static locals in an instance method are kept per instance, so each gauge takes its
            ' first limits once.
            Static m_bInit_AnzeigeBereich As Boolean
            Dim lWert As Short         ' Wert der Prozeßvariablen
            Dim lMaxAdr As Short                ' Wert der max. Begrenzung
            Dim lMinAdr As Short                ' Wert der min. Begrenzung
            Dim fVeränderung As Boolean

            ' CShort throws for values outside the Short range; the empty Catch then skips this
            ' update.
            lWert = CShort(LesePVA(PVADResse))
            lMaxAdr = CShort(LesePVA(MaxAdresse))
            lMinAdr = CShort(LesePVA(MinAdresse))

            ' A limit address without bits means no limit, so the full Short range from -32768 to
            ' 32767 is used.
            If MaxAdresse.BitAnzahl > 0 Then
                lMaxAdr = lMaxAdr
            Else
                lMaxAdr = &H7FFF
            End If

            If MinAdresse.BitAnzahl > 0 Then
                lMinAdr = lMinAdr
            Else
                lMinAdr = &H8000S
            End If

            If Not m_bInit_AnzeigeBereich Then
                m_MinWert = lMinAdr
                m_MaxWert = lMaxAdr
                m_bInit_AnzeigeBereich = True
            End If

            ' Any change of the value or of either limit counts, and the limits are adopted
            ' together with the value.
            fVeränderung = (lWert <> PVWert) Or (lMaxAdr <> m_MaxWert) Or (lMinAdr <> m_MinWert) Or lWert <> PVWert

            ' When ValueIsInvalid_Changed is set, the control repaints regardless of fVeränderung.
            If ValueIsInvalid_Changed Then
                Invalidate()
            End If

            If fVeränderung Then
                m_MinWert = lMinAdr
                m_MaxWert = lMaxAdr

                PVWert = lWert

                ' With BinAmLayerAktualisieren set, the new values are stored but no repaint is
                ' requested here.
                If BinAmLayerAktualisieren Then Exit Sub

                Invalidate()
            End If
        Catch

        End Try
    End Sub

    ' Hier wird OnPaint überschrieben (base.OnPaint verworfen), da diese Methode komplett selbst geschrieben wird.
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Try

            Dim g As Graphics
            Dim py As Long
            Dim p2 As Integer
            Dim lWert As Integer     'Wert, der auf dem Kreis angezeigt werden soll
            Dim lMaxX As Integer     'Maximalen Zeigerbreite
            Dim lMaxY As Integer     'Maximalen Zeigerhöhe
            Dim lStartX As Integer   'X-Position des Ursprungs
            Dim lStartY As Integer   'Y-Position des Ursprungs
            Dim lR As Single         'Radius des Kreises
            Dim lXLin As Integer     'X-Linie zum Start
            Dim lYLin As Integer     'Y-Linie zum Start
            Dim lPfm As Integer
            Dim lPfu As Integer
            Dim lPmm As Integer
            Dim lPmu As Integer
            Dim lUnsichtbar As Single
            Dim lAnlº As Single
            Dim fMinorUpdate As Boolean
            Dim iImg As IImage
            Dim bmp As Bitmap

            Dim ia As System.Drawing.Imaging.ImageAttributes
            Dim pts(2) As Point
            Dim lpParam As IntPtr
            Dim colZeigerFarbe As SolidBrush

            If Clear_Active Then Exit Sub
            If Not m_Aktualisieren Then Exit Sub

            fMinorUpdate = False

            ' Per-instance statics remember the last position. A move sets fMinorUpdate so the
            ' transparent background is fetched again.
            Static ERSTEXPOS As Integer = Me.Left
            Static ERSTEYPOS As Integer = Me.Top

            If Not ERSTEXPOS = Me.Left Then
                ERSTEXPOS = Me.Left
                fMinorUpdate = True
            End If

            If Not ERSTEYPOS = Me.Top Then
                ERSTEYPOS = Me.Top
                fMinorUpdate = True
            End If

            ' The offscreen bitmap is created once and rebuilt when its size differs from the
            ' client area. A rebuild also counts as a minor update.
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            Else
                If Not m_bmpOff.Width = Me.ClientSize.Width Or Not m_bmpOff.Height = Me.ClientSize.Height Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing

                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception

                    End Try

                    fMinorUpdate = True

                End If
            End If

            g = Graphics.FromImage(m_bmpOff)

            ' The transparent background is fetched only when the control moved or its bitmap was
            ' rebuilt, not on every paint.
            If Transparent Then
                If fMinorUpdate Then

                    Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)

                End If
            End If

            ' The source rectangle is the control's own Left, Top, Width and Height, so the
            ' section under the control is copied when the image covers the parent in its
            ' coordinates.
            If Not Me.Hintergrundbild Is Nothing Then
                g.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, _
                New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), System.Drawing.GraphicsUnit.Pixel)
            End If

            If Not Me.Symbole(0) Is Nothing Then

                Dim iInset As Integer

                iInset = 0

                ' With a 3D border, the symbol is inset by 2 pixels on each side, leaving room for
                ' the border.
                If Me.m_3DDarstellung Then
                    iInset = 2
                End If

                Select Case True

                    Case TypeOf Me.Symbole(0) Is System.Drawing.Bitmap


                        'Übertragung des Symbols in den Bitmapcache
                        ia = New System.Drawing.Imaging.ImageAttributes

                        bmp = CType(Me.Symbole(0), Bitmap)

                        ' The whole bitmap is stretched into the inset rectangle.
                        g.DrawImage(bmp, New Rectangle(iInset, iInset, Me.Width - (2 * iInset), Me.Height - (2 * iInset)), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)

                        ia.Dispose()

                        bmp = Nothing

                    Case TypeOf Me.Symbole(0) Is IImage

                        ' GDI+ calls on g must not be made between GetHdc and ReleaseHdc, so the
                        ' IImage draws through the raw device context in between.
                        lpParam = g.GetHdc()

                        iImg = CType(Me.Symbole(0), IImage)

                        iImg.Draw(lpParam, New Rectangle(iInset, iInset, Me.Width - iInset, Me.Height - iInset), IntPtr.Zero)

                        g.ReleaseHdc(lpParam)

                        iImg = Nothing

                End Select

            End If


            ' hier erfolgt die erst nutzererzeugte Zeichnungoperation
            '======================================================================================================

            lWert = PVWert
            ' Skalierung
            If Faktor <> 0 Then
                ' The value is scaled first, then offset: with Faktor 2 and Offset 10, a raw 5
                ' becomes 20.
                lWert = CInt(lWert * Me.Faktor)
            End If
            ' Offset
            lWert = lWert + Me.Offset


            'Maximale Breite des Symbols bezogen auf den Zeiger
            lMaxX = Me.Width
            'Beginn
            p2 = 3


            Dim p1 As Integer

            ' Both margins start at 3 pixels; p2 is the left offset and p1 the top offset of the
            ' drawing area.
            p1 = p2

            'Maximale Breite des Symbols 
            lMaxX = Me.Width - (2 * p2)
            'Maximale Höhe des Symbols bezogen auf den Zeiger
            lMaxY = Me.Height - (2 * p1)

            ' The drawing area is forced to a 2:1 ratio: the longer side is set to twice the
            ' shorter one and its margin is recomputed to center it. Example: 206x56 gives 200x50,
            ' then lMaxX = 100 and p2 = CInt(106 / 2) = 53.
            If lMaxX > lMaxY Then

                lMaxX = (2 * lMaxY)
                p2 = CInt((Me.Width - lMaxX) / 2)

            ElseIf (lMaxY > lMaxX) Then

                lMaxY = (2 * lMaxX)
                p1 = CInt((Me.Height - lMaxY) / 2)

            End If

            'Position des Ursprungs X
            lStartX = CInt((lMaxX / 2))
            'Position des Ursprungs Y
            lStartY = CInt((lMaxY / 2))


            Dim lxAnzeigeWert As Long
            Dim lMax As Long
            Dim lMin As Long

            lMax = m_MaxWert
            lMin = m_MinWert

            Dim lBereich As Long
            Dim lxAnzeigePercent As Single


            ' The value's position in the range is a fraction, e.g. min 0, max 200 and value 50
            ' give 0.25. Values outside the limits give fractions below 0 or above 1, so the
            ' pointer turns past the arc end; an empty or inverted range puts it at the start.
            lBereich = lMax - lMin
            lxAnzeigeWert = lWert - lMin

            If lBereich <= 0 Then
                lxAnzeigePercent = 0
            Else
                lxAnzeigePercent = CSng((lxAnzeigeWert / lBereich))
            End If
            ' Angles here are in units of 45 degrees. Case 1 pivots at the bottom-left and runs
            ' right to up; case 2 pivots at the bottom-right and runs left to up; case 3 pivots at
            ' the bottom center, left over up to right. Case 4 pivots at the top center, left over
            ' down to right; case 5 at the left middle, down over right to up. Any other value
            ' pivots at the center and runs a full circle from up back to up.
            Select Case AnzeigeTyp
                Case 1
                    lXLin = 0
                    lYLin = lMaxY
                    lR = lMaxY
                    lAnlº = 2 + (2 * lxAnzeigePercent)
                Case 2
                    lXLin = lMaxX
                    lYLin = lMaxY
                    lR = lMaxY
                    lAnlº = 6 - (2 * lxAnzeigePercent)
                Case 3
                    lXLin = lStartX
                    lYLin = lMaxY
                    lR = lMaxY
                    lAnlº = 14 - (4 * lxAnzeigePercent)
                Case 4
                    lXLin = lStartX
                    lYLin = 0
                    lR = lMaxY
                    lAnlº = 6 + (4 * lxAnzeigePercent)
                Case 5
                    lXLin = 0
                    lYLin = lStartY
                    lR = lStartY
                    lAnlº = (4 * lxAnzeigePercent)
                Case Else
                    lXLin = lStartX
                    lYLin = lStartY
                    lR = lStartY
                    lAnlº = 12 - (8 * lxAnzeigePercent)
            End Select

            ' Hidden part of the radius: UnsichtbarerBereich 20 with a radius of 50 leaves 10
            ' pixels between the pivot and the pointer foot.
            lUnsichtbar = (Me.m_UnsichtbarerBereich * lR) / 100

            py = Me.Zeigerlänge
            ' Zeigerlänge shortens the pointer only if it lies strictly between the hidden part
            ' and the radius; other values keep the full radius.
            If ((py > lUnsichtbar) And (py < lR)) Then
                lR = py
            End If


            ' py now holds the half-width of the base, clamped to 0..15. At 0, both base corners
            ' coincide.
            py = Me.Zeigerbreite
            If py < 0 Then
                py = 0
            ElseIf py > 15 Then
                py = 15
            End If

            Dim pi As Single

            pi = CSng(Math.PI / 180)

            ' Example for the full circle: a fraction of 0.25 gives 12 - 2 = 10 units, which is
            ' 450 degrees, the same as 90, so the pointer points right.
            lAnlº = lAnlº * 45

            Dim teta As Single
            Dim phi As Single
            Dim teta_sin As Single
            Dim teta_cos As Single
            Dim phi_sin As Single

            Dim phi_cos As Single

            ' X uses sin and Y uses cos, with screen Y growing downward, so 0 degrees points down,
            ' 90 right, 180 up and 270 left.
            teta = lAnlº * pi

            teta_sin = CSng(Math.Sin(teta))
            teta_cos = CSng(Math.Cos(teta))

            ' phi is perpendicular to the pointer. The two base corners lie py pixels to either
            ' side of the foot point along it, giving a base 2 * py wide.
            phi = (lAnlº + 90) * pi
            phi_sin = CSng(Math.Sin(phi))
            phi_cos = CSng(Math.Cos(phi))

            ' Berechnung der Koordinaten der Spitze
            lPfm = CInt(p2 + lXLin + 0.5 + (lR * teta_sin))
            lPfu = CInt(p1 + lYLin + 0.5 + (lR * teta_cos))

            'Berechnung der Koordinaten des Fußpunktes
            lPmm = CInt(p2 + lXLin + 0.5 + (lUnsichtbar * teta_sin))
            lPmu = CInt(p1 + lYLin + 0.5 + (lUnsichtbar * teta_cos))


            'Zuweisung der neuen Koordinaten
            pts(0).X = lPfm
            pts(0).Y = lPfu
            pts(1).X = CInt((lPmm + (py * phi_sin)))
            pts(1).Y = CInt((lPmu + (py * phi_cos)))
            pts(2).X = CInt((lPmm - (py * phi_sin)))
            pts(2).Y = CInt((lPmu - (py * phi_cos)))

            colZeigerFarbe = New SolidBrush(Me.ForeColor)

            g.FillPolygon(colZeigerFarbe, pts)
            colZeigerFarbe.Dispose()

            ' Wider pointers get a black outline.
            If py > 4 Then
                Using penRahmen As New Pen(Color.Black)
                    g.DrawLine(penRahmen, pts(0).X, pts(0).Y, pts(1).X, pts(1).Y)
                    g.DrawLine(penRahmen, pts(0).X, pts(0).Y, pts(2).X, pts(2).Y)
                    g.DrawLine(penRahmen, pts(1).X, pts(1).Y, pts(2).X, pts(2).Y)
                End Using
            End If

            '=================================================================================================

            If m_3DDarstellung Then
                If Me.Eingabefeld Then
                    Call Draw3DBorder(Me, g, 1)
                Else
                    Call Draw3DBorder(Me, g, 0)
                End If

            End If

            ' Status, invalid-value and input-frame overlays are drawn after the pointer, so they
            ' lie on top of it.
            If StatusAdresse.BitAnzahl > 0 Then

                DrawInactive(g)

            End If

            '' Invalid Value
            If ValueIsInvalid() Then
                DrawInvalidOnlineValue(g, Me.Width, Me.Height, ForeColor)
            End If

            If IsCurrentInputField() Then DrawInputFrame(g, Width, Height)

            g.Dispose()

            ' Single copy of the finished image to the screen.
            e.Graphics.DrawImage(m_bmpOff, 0, 0)
        Catch ex As Exception

            ' On any error, the control shows a red area with the exception text instead of the
            ' gauge.
            e.Graphics.FillRectangle(New SolidBrush(Color.Red), Me.ClientRectangle)

            Dim font1 As New Font("Times New Roman", 8, FontStyle.Regular)

            e.Graphics.DrawString(ex.ToString, font1, _
            New SolidBrush(Color.Black), 1, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Empty, so the area is not erased before OnPaint copies the full offscreen image over it.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Releases the offscreen bitmap. RGN is then passed to DeleteRegion before the base class
        ' disposes the control.
        If Not IsNothing(m_bmpOff) Then m_bmpOff.Dispose() : m_bmpOff = Nothing

        DeleteRegion(Me, Me.RGN)

        MyBase.Dispose(disposing)

    End Sub

    ''' <summary>
    ''' Mouse-up events are forwarded to SetzeSystemEreignisMaustaste.
    ''' </summary>
    Private Sub CKreisZeiger_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        SetzeSystemEreignisMaustaste(e)
    End Sub
End Class
