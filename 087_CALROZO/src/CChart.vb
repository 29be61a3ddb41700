''' <summary>
''' Draws a pie, ring, single stacked bar or one-bar-per-value chart from a block of process values
''' and keeps those values current. Aktualisieren reads the raw words, either from an array variable
''' or from consecutive PV addresses, and skips its remaining work when no word has changed since
''' the last call. Otherwise it clamps negatives to zero and stores the values, their sum, their
''' maximum and their percentage shares in fields that OnPaint reads later. OnPaint renders the
''' background, grid, chart, labels and overlays into an off-screen bitmap and copies it to the
''' screen in one call. Pens and brushes made during painting are registered through Merke and
''' disposed when the paint ends.
''' </summary>
Public Class CChart
    Inherits CSchalter
    ''' <summary>
    ''' Backing value for Winkel. The bar legends multiply it by 90 to get the rotation passed to
    ''' DrawTextRotate, so 1, 2 and 3 give 90, 180 and 270 degrees. A value of 0 draws labels
    ''' unrotated with DrawString.
    ''' </summary>
    Private m_iWinkel As Integer = 0
    Private m_bAktualisieren As Boolean = True

    ''' <summary>
    ''' Off-screen surface for every paint. OnPaint creates it on first use, recreates it when its
    ''' size differs from ClientSize, and copies it to e.Graphics once the drawing is done. Dispose
    ''' releases it.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    ''' <summary>
    ''' Degrees-to-radians factor used by every Cos and Sin call in this class. For example, a slice
    ''' midpoint of 45 degrees becomes about 0.7854 radians.
    ''' </summary>
    Public Shared ANGLE_MULTIPLY As Single = 0.0174532925 '=System.Math.PI/180
    ''' <summary>
    ''' Releases the off-screen bitmap and calls DeleteRegion before base disposal. Any exception is
    ''' swallowed, and the Finally block still runs MyBase.Dispose whatever happened before it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If m_bmpOff IsNot Nothing Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
            End If
            DeleteRegion(Me, RGN)
        Catch ex As Exception
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' Values stored as plain integers in CHART_TYP and compared against these members in OnPaint.
    ''' FillEffectRectangle receives the same number as Orientierung: 2, 6 and 7 split the rectangle
    ''' by height, and 3, 4 and 5 split it by width. Pie and Ring (0 and 1) fall into neither group
    ''' there.
    ''' </summary>
    Public Enum _CHART_TYP
        Pie = 0
        Ring = 1
        Bar_One_Vertical = 2
        Bar_One_Horizontal = 3
        Bar_Bottom_to_Top = 4
        Bar_Top_to_Bottom = 5
        Bar_Left_to_Right = 6
        Bar_Right_to_Left = 7
    End Enum
    ''' <summary>
    ''' Backing value for DatenTypAnzeige. The Select cases in Aktualisieren read 0 as 16-bit
    ''' integers, 1 as 32-bit integers and 2 as real values. Value 2 also gives legends a decimal
    ''' format. Any other value leaves MesswertAnzahl and the read loops without a matching case.
    ''' </summary>
    Private pr_DatenTyp As Integer
    Private pr_Grid As Boolean = False
    Private pr_Einheit As String = ""
    ''' <summary>
    ''' Backing value for Legende. OnPaint draws no labels for 0, percentage shares for 1 and the
    ''' raw values for 2.
    ''' </summary>
    Private pr_Legende As Integer
    Private pr_CHART_TYP As Integer
    ''' <summary>
    ''' Colour table with slots 0 to 15. OnPaint uses slot 0 as background and empty-chart colour,
    ''' slot 1 as foreground and text colour, and slots 2 to 15 as series colours chosen by i Mod
    ''' 14. For example, value 14 reuses slot 2.
    ''' </summary>
    Private pr_Farben(15) As System.Drawing.Color

#Region "public property"

    ''' <summary>
    ''' Read by OnPaint to pick the label layout and rotation for the two vertical-bar chart
    ''' families. The horizontal-bar branch ignores it.
    ''' </summary>
    Public Property Winkel() As Integer
        Get
            Return m_iWinkel
        End Get
        Set(ByVal Value As Integer)
            m_iWinkel = Value
        End Set
    End Property

    Public Property DatenTypAnzeige() As Integer
        Get
            Return pr_DatenTyp
        End Get
        Set(ByVal Value As Integer)
            pr_DatenTyp = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridable so a derived control can map its own setting. Values outside the enum skip every
    ''' chart branch in OnPaint, but the grid check, overlays and bitmap copy still run.
    ''' </summary>
    Public Overridable Property CHART_TYP() As Integer
        Get
            Return pr_CHART_TYP
        End Get
        Set(ByVal Value As Integer)
            pr_CHART_TYP = Value
        End Set
    End Property

    Public Property Grid() As Boolean
        Get
            Return pr_Grid
        End Get
        Set(ByVal Value As Boolean)
            pr_Grid = Value
        End Set
    End Property

    Public Property Legende() As Integer
        Get
            Return pr_Legende
        End Get
        Set(ByVal Value As Integer)
            pr_Legende = Value
        End Set
    End Property

    Public Property Einheit() As String
        Get
            Return pr_Einheit
        End Get
        Set(ByVal Value As String)
            pr_Einheit = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the array reference instead of copying. OnPaint indexes up to slot 15, so an
    ''' assigned array shorter than 16 makes painting fail inside its Catch.
    ''' </summary>
    Public Property Farben() As System.Drawing.Color()
        Get
            Return pr_Farben
        End Get
        Set(ByVal Value As System.Drawing.Color())
            pr_Farben = Value
        End Set
    End Property

#End Region

#Region "public sub / function"
    ''' <summary>
    ''' Upper bound, so each value array below has 257 slots; vdfBCK holds two words per slot.
    ''' </summary>
    Private Const MaxMesswertAnzahl As Integer = 256
    ''' <summary>
    ''' Values after clamping to zero or above. Only indexes 0 to MesswertAnzahl - 1 are meaningful
    ''' for the current data.
    ''' </summary>
    Private MessWerte(MaxMesswertAnzahl) As Double '256 Messwerte
    ''' <summary>
    ''' Each value's share of GesamtWert in percent, so the meaningful entries add up to 100.
    ''' OnPaint turns each share into a slice angle by multiplying by 3.6.
    ''' </summary>
    Private PercentValues(MaxMesswertAnzahl) As Double
    ''' <summary>
    ''' Last raw 16-bit words seen, used by Aktualisieren to detect change. The first call does not
    ''' depend on its contents, because m_bInitialized is still false then.
    ''' </summary>
    Private vdfBCK(2 * MaxMesswertAnzahl + 1) As Short
    ''' <summary>
    ''' Largest clamped value. The bar charts divide by it to scale bar lengths relative to the
    ''' biggest value.
    ''' </summary>
    Private MaxMessWert As Double
    ''' <summary>
    ''' Sum of the clamped values. Zero selects the special empty drawing in every chart type.
    ''' </summary>
    Private GesamtWert As Double
    ''' <summary>
    ''' Number of values taken from the current address, clamped to MaxMesswertAnzahl. OnPaint loops
    ''' over exactly this many entries.
    ''' </summary>
    Private MesswertAnzahl As Integer

    ''' <summary>
    ''' Re-reads the configured values, and recomputes the statistics and repaints only when a raw
    ''' word changed or on the first pass. Any exception is swallowed, so the fields keep their last
    ''' computed values.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        ' A refresh already in progress at layer level makes this call do nothing.
        If BinAmLayerAktualisieren Then Return
        Try
            Dim bFehler As Boolean
            Dim bl_Nusched As Boolean
            Dim i As Integer
            Dim bNuwerte As Boolean

            Dim Typ As Byte
            'muss ein INT-Wert sein!!!
            bl_Nusched = False
            ' Variable type 8 switches to the array path, which reads words by index from
            ' ArrayItem instead of walking consecutive PV addresses.
            Typ = VDF(PVADResse.GR, PVADResse.PV).VariablenTyp
            If Typ = 8 Then bl_Nusched = True
            ' Without a bit count nothing is read and the previous statistics stay as they are.
            If PVADResse.BitAnzahl = 0 Then Exit Sub
            If bl_Nusched Then
                ' The array path first takes the remaining array length from ArrayItem as the
                ' count.
                MesswertAnzahl = GetArraylength(PVADResse.GR, PVADResse.PV) - ArrayItem
            Else
                Select Case DatenTypAnzeige
                    Case 0 'Integer 16 Bit
                        MesswertAnzahl = PVADResse.BitAnzahl / 16
                    Case 1, 2 'Integer 32 Bit, Real
                        MesswertAnzahl = PVADResse.BitAnzahl / 32
                End Select
            End If
            ' Runs after the branch above and replaces its count whenever BitAnzahl is positive,
            ' so the bit width decides the count. For example, BitAnzahl 96 gives 6 values as
            ' 16-bit integers or 3 values as 32-bit or real values. Any other DatenTypAnzeige
            ' leaves the count unchanged.
            If PVADResse.BitAnzahl > 0 Then
                Select Case DatenTypAnzeige
                    Case 0 'Integer 16 Bit
                        MesswertAnzahl = PVADResse.BitAnzahl / 16
                    Case 1, 2 'Integer 32 Bit, Real
                        MesswertAnzahl = PVADResse.BitAnzahl / 32
                End Select
            End If

            ' Keeps the count within the arrays, whose upper bound is MaxMesswertAnzahl. For
            ' example, 512 words of 16-bit data are cut to 256 values.
            If MesswertAnzahl > MaxMesswertAnzahl Then MesswertAnzahl = MaxMesswertAnzahl

            If bl_Nusched Then
                ' Change detection on the raw 16-bit words. vdfBCK keeps the last word seen at
                ' each position counted from ArrayItem, so a change in any word, even of a 32-bit
                ' value, triggers a recompute.
                For i = ArrayItem To ArrayItem + CInt(PVADResse.BitAnzahl / 16) - 1
                    Dim Wort As Short
                    ' Raw word at array position i. Its slot in vdfBCK is counted from ArrayItem,
                    ' so ArrayItem 10 and i 12 use slot 2.
                    Wort = ReadArrayItem(PVADResse.GR, PVADResse.PV, i)
                    If vdfBCK(i - ArrayItem) <> Wort Then
                        vdfBCK(i - ArrayItem) = Wort
                        bNuwerte = True
                    End If
                Next ' i
                ' Unchanged words after the first successful pass end the call here. The
                ' statistics and the displayed picture then stay as they were, with no Invalidate.
                If Not bNuwerte And m_bInitialized Then
                    Exit Sub
                End If
                ' Array path decode. Each branch writes MessWerte from index 0 upward, independent
                ' of ArrayItem, and clamps negatives to zero.
                Select Case DatenTypAnzeige
                    Case 0 'Integer 16 Bit
                        Dim i1 As Integer = 0
                        For i = ArrayItem To ArrayItem + CInt(PVADResse.BitAnzahl / 16) - 1
                            ' Positions at or beyond the array length are not read, so such a slot
                            ' keeps whatever MessWerte held before and is only clamped.
                            If i < GetArraylength(PVADResse.GR, PVADResse.PV) Then
                                MessWerte(i1) = ReadArrayItem(PVADResse.GR, PVADResse.PV, i)
                            End If
                            If MessWerte(i1) < 0 Then MessWerte(i1) = 0
                            i1 += 1
                        Next i
                    Case 1 'Integer 32-Bit
                        Dim i1 As Integer = 0
                        Dim IntAdrLo As Short
                        Dim IntAdrHi As Short
                        Dim Wert32 As Integer
                        ' Walks the words in pairs. The word at i is passed as IntAdrLo and the
                        ' one at i + 1 as IntAdrHi, and i1 counts the resulting values, so 6 words
                        ' produce values 0 to 2.
                        For i = ArrayItem To ArrayItem + CInt(PVADResse.BitAnzahl / 16) - 1 Step 2
                            ' Requires both words of the pair to lie inside the array. With length
                            ' 10, the pair starting at i = 9 is skipped and its slot keeps its old
                            ' value.
                            If i < GetArraylength(PVADResse.GR, PVADResse.PV) - 1 Then
                                IntAdrLo = ReadArrayItem(PVADResse.GR, PVADResse.PV, i)
                                IntAdrHi = ReadArrayItem(PVADResse.GR, PVADResse.PV, i + 1)
                                MessWerte(i1) = Int16ToInt32(Wert32, IntAdrLo, IntAdrHi)
                            End If
                            If MessWerte(i1) < 0 Then MessWerte(i1) = 0
                            i1 += 1
                        Next i
                    Case 2 'Realwerte
                        Dim i1 As Integer = 0
                        Dim RealAdrLo As Short
                        Dim RealAdrHi As Short
                        ' Same pairing as the 32-bit case, but the two words are handed to
                        ' Int16ToSingle to form a real value.
                        For i = ArrayItem To ArrayItem + CInt(PVADResse.BitAnzahl / 16) - 1 Step 2
                            If i < GetArraylength(PVADResse.GR, PVADResse.PV) - 1 Then
                                RealAdrLo = ReadArrayItem(PVADResse.GR, PVADResse.PV, i)
                                RealAdrHi = ReadArrayItem(PVADResse.GR, PVADResse.PV, i + 1)
                                MessWerte(i1) = Int16ToSingle(RealAdrLo, RealAdrHi)
                            End If
                            If MessWerte(i1) < 0 Then MessWerte(i1) = 0
                            i1 += 1
                        Next i
                End Select
            Else
                ' LeseAdr reads one 16-bit PV at a time. PV numbers run 0 to 255 within a GR,
                ' then continue in the next GR: PV 255 + 1 becomes PV 0 of GR + 1.
                Dim LeseAdr As PVADR
                ' Working address for single 16-bit reads, started at the configured address. It
                ' walks forward so the original PVADResse stays unchanged.
                LeseAdr.GR = PVADResse.GR
                LeseAdr.PV = PVADResse.PV
                LeseAdr.Offset = PVADResse.Offset
                LeseAdr.BitAnzahl = 16
                Dim Wort As Short

                ' Compares one word per 16 bits of the configured width, limited to the size of
                ' vdfBCK. For example, BitAnzahl 64 compares 4 words.
                For i = 0 To Math.Min(CInt(PVADResse.BitAnzahl / 16), vdfBCK.Length) - 1 'sizeof INT!!!!
                    Wort = LesePV16(LeseAdr)
                    If vdfBCK(i) <> Wort Then
                        vdfBCK(i) = Wort
                        bNuwerte = True
                    End If
                    ' Each step moves to the next PV. Step 255 wraps to PV 0 and advances GR, as
                    ' the existing comment describes.
                    LeseAdr.PV += 1
                    If LeseAdr.PV > 255 Then
                        LeseAdr.PV = 0
                        LeseAdr.GR += 1
                    End If
                Next ' i
                ' Same early exit as the array path. Unchanged words after the first pass leave
                ' everything as it is.
                If Not bNuwerte And m_bInitialized Then
                    Exit Sub
                End If
                ' The change loop advanced LeseAdr, so the decode pass restarts from the
                ' configured address.
                LeseAdr.GR = PVADResse.GR
                LeseAdr.PV = PVADResse.PV
                LeseAdr.Offset = PVADResse.Offset
                ' Decodes MesswertAnzahl values by type. 16-bit values advance PV by 1, while
                ' 32-bit and real values advance it by 2 and set BitAnzahl to 32 before each read.
                For i = 0 To MesswertAnzahl - 1
                    Select Case DatenTypAnzeige
                        Case 0 'Integer 16 Bit
                            LeseAdr.BitAnzahl = 16
                            MessWerte(i) = LesePV16(LeseAdr)
                            LeseAdr.PV += 1
                            If LeseAdr.PV > 255 Then
                                LeseAdr.PV = 0
                                LeseAdr.GR += 1
                            End If
                        Case 1 'Integer 32 Bit
                            LeseAdr.BitAnzahl = 32
                            MessWerte(i) = LesePV32(LeseAdr)
                            ' Two PVs per 32-bit value. For example, PV 254 becomes 256, which the
                            ' check below turns into PV 0 of the next GR.
                            LeseAdr.PV += 2
                            If LeseAdr.PV > 255 Then
                                LeseAdr.PV = 0
                                LeseAdr.GR += 1
                            End If
                        Case 2 'Real
                            LeseAdr.BitAnzahl = 32
                            MessWerte(i) = LesePV32Real(LeseAdr)
                            LeseAdr.PV += 2
                            If LeseAdr.PV > 255 Then
                                LeseAdr.PV = 0
                                LeseAdr.GR += 1
                            End If
                    End Select
                    ' Clamping keeps the sum, the shares and the slice angles non-negative. A
                    ' value of -5 is drawn and labelled as 0.
                    If MessWerte(i) < 0 Then MessWerte(i) = 0
                Next i
            End If
            ' Sum and maximum over the clamped values. For example, 10, 30, 0 and 60 give
            ' GesamtWert 100 and MaxMessWert 60.
            GesamtWert = 0
            MaxMessWert = 0
            For i = 0 To MesswertAnzahl - 1
                If MessWerte(i) > MaxMessWert Then MaxMessWert = MessWerte(i)
                GesamtWert += MessWerte(i)
            Next i
            For i = 0 To MesswertAnzahl - 1
                ' A zero total would divide by zero, so each entry gets an equal share instead.
                ' For example, 4 values give 25 each. OnPaint uses its own drawing for this case
                ' and labels those shares as 0.0.
                If GesamtWert = 0 Then
                    PercentValues(i) = 100 / MesswertAnzahl
                Else
                    ' Example: with total 100, the value 30 becomes a share of 30.
                    PercentValues(i) = MessWerte(i) / GesamtWert * 100
                End If
            Next i
            ' Marks the first complete pass, so later calls may exit early when nothing changed.
            ' Invalidate then schedules OnPaint to show the new data.
            If Not m_bInitialized Then m_bInitialized = True
            Invalidate()
            bFehler = False
SWWert:
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Draws the whole control into m_bmpOff, then copies it to the screen. Background, optional
    ''' grid, the chart type chosen by CHART_TYP, labels and overlays are drawn in that order. It
    ''' reads the fields that Aktualisieren fills and does not modify them. Rotated bar legends
    ''' finish the paint early inside their branch.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = Nothing
        Dim MyFont As Font = Nothing
        Try
            ' Either flag makes the paint do nothing visible. The Finally block still runs with
            ' nothing to release.
            If Clear_Active Then Exit Sub
            If Not m_Aktualisieren Then Exit Sub

            Dim Druck As Boolean

            Druck = False

            ' Static locals keep the last seen position between paints of this control. A move
            ' sets Druck, which forces the transparent background to be fetched again.
            Static StaticVariable_LastLeft As Integer = Left
            Static StaticVariable_LastTop As Integer = Top

            If StaticVariable_LastLeft <> Left Then
                StaticVariable_LastLeft = Left
                Druck = True
            End If
            If StaticVariable_LastTop <> Top Then
                StaticVariable_LastTop = Top
                Druck = True
            End If

            ' The first bitmap uses Width and Height, while later paints compare against
            ' ClientSize. A mismatch replaces the bitmap and also sets Druck.
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            Else
                If m_bmpOff.Width <> ClientSize.Width Or _
                   m_bmpOff.Height <> ClientSize.Height Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    ' If creating the new bitmap fails, m_bmpOff stays Nothing. Graphics.FromImage
                    ' then throws, and the outer Catch ends the paint without copying anything.
                    Try
                        'ClientSize hier wegen Drucken
                        m_bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception

                    End Try
                    Druck = True
                End If
            End If

            ' Every drawing step below targets the bitmap, not e.Graphics, until the final
            ' DrawImage.
            g = System.Drawing.Graphics.FromImage(m_bmpOff)
            If Transparent Then
                ' The background image is refetched only after a move or resize. Otherwise the
                ' image from an earlier paint is reused.
                If Druck Then
                    Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If
            If Transparent And Hintergrundbild IsNot Nothing Then
                ' The source rectangle is the control's own bounds in Left and Top coordinates, so
                ' the matching part of the stored background fills the client area.
                g.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            Else
                DrawEffect(Me, g)
            End If

            Dim i, j As Integer
            Dim WinkelAnfang As Single
            Dim WinkelDifferenz As Single
            Dim Farbe As System.Drawing.Color
            Dim MeinPen As Pen


            ' The colour table overrides BackColor and ForeColor on every paint, so changing them
            ' elsewhere is undone here.
            Me.BackColor = Farben(0) 'Hintergrundfarbe
            Me.ForeColor = Farben(1)

            ' Falls back to the fixed-family font when the configured font cannot be built. Both
            ' helpers return Nothing on failure.
            MyFont = HoleSchriftart()
            If MyFont Is Nothing Then MyFont = HoleErsatzSchriftart()

            'GridLines auf den Background 
            If Grid Then
                ' Grid lines every 20 pixels, starting on the side where the bars grow from. For
                ' example, Width 100 with Bar_Right_to_Left draws lines at x 99, 79, 59, 39 and
                ' 19. Pie, ring and single-bar charts get no grid.
                Select Case CHART_TYP
                    Case _CHART_TYP.Pie, _CHART_TYP.Ring, _CHART_TYP.Bar_One_Horizontal, _CHART_TYP.Bar_One_Vertical

                    Case _CHART_TYP.Bar_Left_to_Right
                        'Grid Vertikal links nach rechts
                        For i = 0 To Width Step 20
                            g.DrawLine(Merke(New Pen(ForeColor)), i, 0, i, Height)
                        Next i
                    Case _CHART_TYP.Bar_Right_to_Left
                        'Grid Vertikal rechts nach links
                        For i = Width - 1 To 0 Step -20
                            g.DrawLine(Merke(New Pen(ForeColor)), i, 0, i, Height)
                        Next i
                    Case _CHART_TYP.Bar_Bottom_to_Top
                        'Grid Horizontal unten nach oben
                        For j = Height - 1 To 0 Step -20
                            g.DrawLine(Merke(New Pen(ForeColor)), 0, j, Width, j)
                        Next j
                    Case _CHART_TYP.Bar_Top_to_Bottom
                        'Grid Horizontal oben nach unten
                        For j = 0 To Height Step 20
                            g.DrawLine(Merke(New Pen(ForeColor)), 0, j, Width, j)
                        Next j
                End Select
            End If
            Select Case CHART_TYP
                Case _CHART_TYP.Pie
                    ' With no values the pie branch draws nothing, and only the background and
                    ' overlays appear.
                    If MesswertAnzahl > 0 Then

                        MeinPen = Merke(New Pen(ForeColor, 1))
                        If Not Transparent Then
                            ' The bitmap is cleared only for an opaque control without effects, so
                            ' a transparent or effect background drawn above survives.
                            If Effects = 0 Then g.Clear(BackColor)
                        End If

                        WinkelAnfang = 0
                        WinkelDifferenz = 0
                        '' zeichnen und filleffect anpassen
                        If GesamtWert = 0 Then
                            ' A zero total draws two full discs: first a disc in Farben(1) at the
                            ' shadow offset, then the darkened Farben(0) disc over it near the
                            ' centre.
                            Farbe = Farben(0)
                            ' shadow
                            Farbe = Color.FromArgb(Farbe.R / 2, Farbe.G / 2, Farbe.B / 2)
                            ' Shadow geometry is the centre shifted 1 right and 5 down, with
                            ' radius half the width minus 5. For a 100 x 100 control that is (51,
                            ' 55) and radius 45. In 3D mode the centre becomes (50, 52).
                            Dim x1 As Integer = CInt(Me.Width / 2) + 1
                            Dim y1 As Integer = CInt(Me.Height / 2) + 5
                            Dim r1 As Integer = CInt(Me.Width / 2) - 5
                            If Darstellung_3D Then
                                x1 = (Me.Width / 2)
                                y1 = CInt(Me.Height / 2) + 2
                                r1 = CInt(Me.Width / 2) - 5
                            Else
                            End If
                            FillPie(g, Merke(New SolidBrush(Farben(1))), x1, y1, r1, 0, 360)

                            x1 = (Me.Width / 2)
                            y1 = CInt(Me.Height / 2) - 1
                            r1 = CInt(Me.Width / 2) - 5
                            FillPie(g, Merke(New SolidBrush(Farbe)), x1, y1, r1, 0, 360)
                        Else
                            ' First pass draws every slice in its half-brightness colour at the
                            ' shadow position, so the coloured pass below leaves a shadow edge
                            ' showing.
                            For i = 0 To MesswertAnzahl - 1
                                Dim Perc As Double
                                Perc = PercentValues(i)

                                ' 1 % = 3.6 Grad
                                WinkelDifferenz = 360 * CSng(Perc / 100)
                                ' Series colour index cycles through slots 2 to 15. For example,
                                ' value 15 uses slot 3.
                                j = i Mod 14
                                Farbe = Farben(2 + j)
                                ' shadow
                                Farbe = Color.FromArgb(Farbe.R / 2, Farbe.G / 2, Farbe.B / 2)
                                Dim x1 As Integer = CInt(Me.Width / 2) + 1
                                Dim y1 As Integer = CInt(Me.Height / 2) + 5
                                Dim r1 As Integer = CInt(Me.Width / 2) - 5
                                If Darstellung_3D Then
                                    x1 = (Me.Width / 2)
                                    y1 = CInt(Me.Height / 2) + 2
                                    r1 = CInt(Me.Width / 2) - 5
                                Else
                                End If
                                FillPie(g, Merke(New SolidBrush(Farbe)), x1, y1, r1, WinkelAnfang, WinkelDifferenz + WinkelAnfang)
                                ' Each next slice starts 0.1 degree before the previous one ended,
                                ' so neighbours overlap by that amount. For example, a 25 percent
                                ' slice spans 0 to 90 and the next one starts at 89.9.
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i


                            ' Second pass draws the real colours centred 1 pixel above the middle,
                            ' over the shadows. Zero shares are skipped here, but the start angle
                            ' still uses the same running sum as the shadow pass.
                            WinkelAnfang = 0
                            WinkelDifferenz = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim Perc As Double
                                Perc = PercentValues(i)
                                If Perc = 0 Then Continue For

                                WinkelDifferenz = 360 * CSng(Perc / 100)
                                j = i Mod 14
                                Farbe = Farben(2 + j)

                                FillPie(g, Merke(New SolidBrush(Farbe)), CInt(Me.Width / 2), CInt(Me.Height / 2) - 1, CInt(Me.Width / 2) - 5, WinkelAnfang, WinkelDifferenz + WinkelAnfang)
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i
                        End If
                        '------------------------------------------------------
                        If Legende > 0 Then
                            ' Labels sit at three quarters of the radius along each slice's
                            ' mid-angle. For a 100 x 100 control (centre 50, 49, radius 45), a
                            ' slice from 0 to 90 puts the label at x 74 minus half its width, y
                            ' 65.
                            WinkelAnfang = 0
                            WinkelDifferenz = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim Perc As Double
                                Perc = PercentValues(i)

                                WinkelDifferenz = 360 * CSng(Perc / 100)
                                Dim s As String = ""
                                ' A zero total forces the percentage label to 0.0, even though
                                ' PercentValues holds equal shares.
                                If GesamtWert = 0 Then Perc = 0
                                If Legende = 1 Then
                                    s = Format$(Perc, "0.0")
                                End If
                                If Legende = 2 Then
                                    If DatenTypAnzeige = 2 Then
                                        s = Format$(MessWerte(i), "0.00")
                                    Else
                                        s = Format$(MessWerte(i), "0")
                                    End If

                                End If
                                ' Unit text is appended with trailing spaces removed. For example,
                                ' 12.5 with Einheit "% " becomes "12.5%".
                                s = s & Einheit.TrimEnd
                                Dim x As Integer = (Me.Width / 2)
                                Dim y As Integer = CInt(Me.Height / 2) - 1
                                Dim radius As Integer = CInt(Me.Width / 2) - 5
                                Dim x1 As Integer = x + CInt(Math.Cos((WinkelAnfang + (WinkelDifferenz / 2)) * ANGLE_MULTIPLY) * radius / 4 * 3)
                                Dim msize As Drawing.SizeF
                                msize = g.MeasureString(s, MyFont)
                                x1 -= CInt(msize.Width / 2)
                                Dim y1 As Integer = y + CInt(Math.Sin((WinkelAnfang + (WinkelDifferenz / 2)) * ANGLE_MULTIPLY) * radius / 4 * 3 - 8)

                                ' A zero value with a positive total gets no label. With a zero
                                ' total every value is labelled, and each gets a 4 x 4 swatch in
                                ' its series colour left of the text.
                                If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                    If MessWerte(i) = 0 And GesamtWert = 0 Then
                                        j = i Mod 14
                                        g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), x1 - 4, y1 - 3, 4, 4)
                                    End If
                                    g.DrawString(s, MyFont, Merke(New SolidBrush(ForeColor)), x1, y1)
                                End If
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i
                        End If
                    End If
                Case _CHART_TYP.Ring
                    ' Same structure as the pie branch, using ring segments from FillRingPie.
                    If MesswertAnzahl > 0 Then
                        MeinPen = Merke(New Pen(ForeColor, 1))
                        If Not Transparent Then
                            If Effects = 0 Then g.Clear(BackColor)
                        End If

                        WinkelAnfang = 0
                        WinkelDifferenz = 0
                        '' zeichnen und filleffect anpassen
                        If GesamtWert = 0 Then
                            ' Zero total draws the full ring twice, the Farben(1) ring at the
                            ' shadow offset and the darkened Farben(0) ring at the exact centre.
                            Farbe = Farben(0)
                            ' shadow
                            Farbe = Color.FromArgb(Farbe.R / 2, Farbe.G / 2, Farbe.B / 2)
                            Dim x1 As Integer = CInt(Me.Width / 2) + 1
                            Dim y1 As Integer = CInt(Me.Height / 2) + 5
                            Dim r1 As Integer = CInt(Me.Width / 2) - 5
                            If Darstellung_3D Then
                                x1 = (Me.Width / 2)
                                y1 = CInt(Me.Height / 2) + 2
                                r1 = CInt(Me.Width / 2) - 5
                            Else
                            End If
                            FillRingPie(g, Merke(New SolidBrush(Farben(1))), x1, y1, r1, 0, 360)

                            x1 = (Me.Width / 2)
                            y1 = (Me.Height / 2)
                            r1 = CInt(Me.Width / 2) - 5
                            FillRingPie(g, Merke(New SolidBrush(Farbe)), x1, y1, r1, 0, 360)
                        Else
                            For i = 0 To MesswertAnzahl - 1
                                Dim Perc As Double
                                Perc = PercentValues(i)

                                ' 1 % = 3.6 Grad
                                WinkelDifferenz = 360 * CSng(Perc / 100)
                                j = i Mod 14
                                Farbe = Farben(2 + j)
                                ' shadow
                                Farbe = Color.FromArgb(Farbe.R / 2, Farbe.G / 2, Farbe.B / 2)
                                Dim x1 As Integer = CInt(Me.Width / 2) + 1
                                Dim y1 As Integer = CInt(Me.Height / 2) + 5
                                Dim r1 As Integer = CInt(Me.Width / 2) - 5
                                If Darstellung_3D Then
                                    x1 = (Me.Width / 2)
                                    y1 = CInt(Me.Height / 2) + 2
                                    r1 = CInt(Me.Width / 2) - 5
                                Else
                                End If
                                FillRingPie(g, Merke(New SolidBrush(Farbe)), x1, y1, r1, WinkelAnfang, WinkelDifferenz + WinkelAnfang)
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i


                            WinkelAnfang = 0
                            WinkelDifferenz = 0
                            ' Coloured pass centred at Width / 2 and Height / 2. Unlike the pie,
                            ' zero shares are not skipped and simply produce an empty sweep.
                            For i = 0 To MesswertAnzahl - 1
                                WinkelDifferenz = 360 * CSng(PercentValues(i) / 100)
                                j = i Mod 14
                                Farbe = Farben(2 + j)
                                FillRingPie(g, Merke(New SolidBrush(Farbe)), CInt(Me.Width / 2), CInt(Me.Height / 2), CInt(Me.Width / 2) - 5, WinkelAnfang, WinkelDifferenz + WinkelAnfang)
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i
                        End If
                        '------------------------------------------------------
                        If Legende > 0 Then
                            ' Same label placement as the pie, except the 5-pixel upward shift is
                            ' applied after rounding. The brush is Farben(1), which OnPaint has
                            ' just copied into ForeColor.
                            WinkelAnfang = 0
                            WinkelDifferenz = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim Perc As Double
                                Perc = PercentValues(i)
                                WinkelDifferenz = 360 * CSng(Perc / 100)
                                If GesamtWert = 0 Then Perc = 0
                                Dim s As String = ""
                                If Legende = 1 Then
                                    s = Format$(Perc, "0.0")
                                End If
                                If Legende = 2 Then
                                    If DatenTypAnzeige = 2 Then
                                        s = Format$(MessWerte(i), "0.00")
                                    Else
                                        s = Format$(MessWerte(i), "0")
                                    End If

                                End If
                                If Legende = 1 Then
                                    s = Format$(Perc, "0.0")
                                End If
                                s = s & Einheit.TrimEnd
                                Dim x As Integer = (Me.Width / 2)
                                Dim y As Integer = CInt(Me.Height / 2) - 1
                                Dim radius As Integer = CInt(Me.Width / 2) - 5
                                Dim x1 As Integer = x + CInt(Math.Cos((WinkelAnfang + (WinkelDifferenz / 2)) * ANGLE_MULTIPLY) * radius / 4 * 3)
                                Dim msize As Drawing.SizeF
                                msize = g.MeasureString(s, MyFont)
                                x1 -= CInt(msize.Width / 2)
                                Dim y1 As Integer = y + CInt(Math.Sin((WinkelAnfang + (WinkelDifferenz / 2)) * ANGLE_MULTIPLY) * radius / 4 * 3) - 5

                                If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                    If MessWerte(i) = 0 And GesamtWert = 0 Then
                                        j = i Mod 14
                                        g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), x1 - 4, y1 - 3, 4, 4)
                                    End If
                                    g.DrawString(s, MyFont, Merke(New SolidBrush(Farben(1))), x1, y1)
                                End If
                                WinkelAnfang += CSng(WinkelDifferenz - 0.1)
                            Next i
                        End If
                    End If
                Case _CHART_TYP.Bar_One_Vertical, _CHART_TYP.Bar_One_Horizontal
                    ' Single-bar charts split one bar into consecutive segments, one per value,
                    ' sized by percentage share instead of by MaxMessWert.
                    If MesswertAnzahl > 0 And MaxMessWert > -1 Then
                        Dim Einz_X_l, Einz_X_b, Einz_X_r As Integer
                        Dim Einz_Y_t, Einz_Y_h, Einz_Y_r As Integer
                        Einz_X_l = 0
                        Einz_X_b = 0
                        Einz_X_r = 0
                        Einz_Y_t = 0
                        Einz_Y_h = 0
                        Einz_Y_r = 0
                        ' Each segment rectangle is built before the running position moves on.
                        ' For Width 200 and shares 25 and 75, Bar_One_Vertical gives x 0 width 50
                        ' and x 50 width 150, each full height. The loop ends at once when the
                        ' total is zero, so no segment is drawn.
                        For i = 0 To MesswertAnzahl - 1
                            'einzeln alle Balken berechnet
                            If GesamtWert = 0 Then Exit For
                            Select Case CHART_TYP
                                Case _CHART_TYP.Bar_One_Vertical
                                    Einz_X_b = (PercentValues(i) / 100 * Width)
                                    Einz_X_r = Einz_X_b
                                    Einz_Y_t = 0
                                    Einz_Y_h = Height
                                    Einz_Y_r = Einz_Y_h
                                Case _CHART_TYP.Bar_One_Horizontal
                                    Einz_X_l = 0
                                    Einz_X_b = Width
                                    Einz_X_r = Einz_X_b
                                    Einz_Y_h = (PercentValues(i) / 100 * Height)
                                    Einz_Y_r = Einz_Y_h
                            End Select
                            Dim r As Rectangle = New Rectangle(Einz_X_l, Einz_Y_t, Einz_X_r, Einz_Y_r)
                            Select Case CHART_TYP
                                Case _CHART_TYP.Bar_One_Vertical
                                    Einz_X_l += Einz_X_b
                                Case _CHART_TYP.Bar_One_Horizontal
                                    Einz_Y_t += Einz_Y_h
                            End Select
                            j = i Mod 14
                            Dim orgColor As Color = Farben(2 + j)
                            Dim shadowColor As Color = Color.FromArgb(orgColor.R / 2, orgColor.G / 2, orgColor.B / 2)
                            ' Without effects a plain fill is used. Otherwise CHART_TYP is passed
                            ' as the orientation, so Bar_One_Vertical (2) splits by height and
                            ' Bar_One_Horizontal (3) splits by width.
                            If Effects = 0 Then
                                g.FillRectangle(Merke(New SolidBrush(orgColor)), r)
                            Else
                                FillEffectRectangle(g, r, orgColor, BackColor, Effects, CHART_TYP)
                            End If
                        Next i

                        If Legende > 0 Then 'Legende anzeigen
                            'Winkel freigeschaltet
                            If Winkel > 0 Then
                                ' With rotated labels, the border, inactive and invalid marks and
                                ' the input frame are drawn and the bitmap is copied to the screen
                                ' here, before the labels. The Return after the label loop then
                                ' skips the shared tail at the end of OnPaint.
                                If Darstellung_3D Then Draw3DBorder(Me, g, 1)

                                If Me.StatusAdresse.BitAnzahl > 0 Then
                                    Me.DrawInactive(g)
                                End If
                                If (Me.ValueIsInvalid) Then
                                    DrawInvalidOnlineValue(g, Width, Height, ForeColor)
                                End If
                                ' inputframe
                                If (Me.IsCurrentInputField AndAlso Not Me.bMouseDown) Then
                                    DrawInputFrame(g, Width, Height)
                                End If
                                e.Graphics.DrawImage(m_bmpOff, 0, 0)
                            End If
                            ' Resets the running positions so the label pass walks the same
                            ' segment geometry as the drawing pass.
                            Einz_X_l = 0
                            Einz_X_r = 0
                            Einz_Y_t = 0
                            Einz_Y_r = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim s As String = ""
                                If Legende = 1 Then
                                    If GesamtWert <> 0 Then
                                        s = Format$(PercentValues(i), "0.0")
                                    Else
                                        s = Format$(0, "0.0")
                                    End If
                                End If
                                If Legende = 2 Then
                                    If DatenTypAnzeige = 2 Then
                                        ' Real values get one decimal in bar legends, while pie
                                        ' and ring legends use two.
                                        s = Format$(MessWerte(i), "0.0")
                                    Else
                                        s = Format$(MessWerte(i), "0")
                                    End If
                                End If
                                s = s & Einheit.TrimEnd
                                Dim X_Anfang, Y_Anfang As Integer
                                Dim MeasureString As SizeF
                                'einzeln alle Balken berechnet
                                MeasureString = g.MeasureString(s, MyFont)

                                Select Case CHART_TYP
                                    Case _CHART_TYP.Bar_One_Vertical
                                        ' Layout by rotation. Case 0 centres the text in its
                                        ' segment, for example segment x 50 width 150 and text
                                        ' width 30 give x 110. Cases 1 and 3 centre using the
                                        ' measured height, because a 90 or 270 degree turn swaps
                                        ' the text's extent.
                                        Select Case Winkel
                                            Case 0
                                                Einz_X_r = (PercentValues(i) / 100 * Width)
                                                X_Anfang = Einz_X_l + CInt((Einz_X_r - MeasureString.Width) / 2)
                                                Einz_X_l += Einz_X_r
                                                Y_Anfang = (Height - MeasureString.Height) / 2
                                            Case 1
                                                Einz_X_r = (PercentValues(i) / 100 * Width)
                                                X_Anfang = Einz_X_l + CInt((Einz_X_r - MeasureString.Height) / 2)
                                                Einz_X_l += Einz_X_r
                                                Y_Anfang = (Height + MeasureString.Width) / 2
                                            Case 2
                                            Case 3
                                                Einz_X_r = (PercentValues(i) / 100 * Width)
                                                X_Anfang = Einz_X_l + CInt((Einz_X_r + MeasureString.Height) / 2)
                                                Einz_X_l += Einz_X_r
                                                Y_Anfang = (Height - MeasureString.Width) / 2
                                        End Select
                                    Case _CHART_TYP.Bar_One_Horizontal
                                        X_Anfang = (Width - MeasureString.Width) / 2
                                        Einz_Y_r = (PercentValues(i) / 100 * Height)
                                        Y_Anfang = Einz_Y_t + CInt((Einz_Y_r - MeasureString.Height) / 2)
                                        Einz_Y_t += Einz_Y_r
                                End Select
                                ' Clamps keep the label inside the control. Each rotation checks
                                ' the extent that runs along x after turning, and all cases
                                ' finally limit the bottom edge to Height.
                                If Winkel = 0 Then
                                    If X_Anfang + MeasureString.Width > Width Then
                                        X_Anfang = Width - MeasureString.Width
                                    End If
                                    If Y_Anfang < 1 Then Y_Anfang = 1
                                End If
                                If Winkel = 1 Then
                                    If X_Anfang + MeasureString.Height > Width Then
                                        X_Anfang = (Width - MeasureString.Height)
                                    End If
                                    If X_Anfang < 1 Then X_Anfang = 1
                                End If
                                If Winkel = 3 Then
                                    If X_Anfang > Width Then X_Anfang = Width
                                    If X_Anfang - MeasureString.Height < 1 Then X_Anfang = MeasureString.Height
                                End If
                                If Y_Anfang + MeasureString.Height > Height Then
                                    Y_Anfang = Height - MeasureString.Height
                                End If
                                ' Same visibility rule as the pie: zero values are labelled only
                                ' when the total is zero, then with a colour swatch.
                                If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                    If MessWerte(i) = 0 And GesamtWert = 0 Then
                                        j = i Mod 14
                                        g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), X_Anfang - 4, Y_Anfang - 3, 4, 4)
                                    End If
                                    If Winkel = 0 Then
                                        g.DrawString(s, MyFont, Merke(New SolidBrush(ForeColor)), X_Anfang, Y_Anfang)
                                    Else
                                        Dim tx As Integer
                                        Dim ty As Integer
                                        Dim hWnd As New System.IntPtr
                                        tx = X_Anfang
                                        ty = Y_Anfang
                                        hWnd = IntPtr.Zero
                                        ' Rotated text goes through DrawTextRotate with the window
                                        ' handle, taking font and colour from the control's Get
                                        ' accessors instead of MyFont.
                                        hWnd = GetHwnd(Me)
                                        '' Ausgabe
                                        DrawTextRotate(g, hWnd, s, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Winkel * 90, tx, ty, Me.Width, Me.Height, DrawTextAlignment.RotateAlignment.Left)
                                    End If
                                End If

                            Next
                            If Winkel > 0 Then
                                Return
                            End If
                        End If
                    End If
                Case _CHART_TYP.Bar_Bottom_to_Top, _CHART_TYP.Bar_Top_to_Bottom
                    'vertikale Balken
                    If MesswertAnzahl > 0 And MaxMessWert > -1 Then
                        ' Column chart: each value gets a column Width / MesswertAnzahl wide and 6
                        ' pixels narrower when drawn. Height is scaled against MaxMessWert, not
                        ' the total. For example, Width 300 with 3 values gives 100-pixel slots
                        ' and 94-pixel columns.
                        Dim Einz_Y_h, Einz_X_b As Integer
                        Dim Einz_Y_h_pos As Integer
                        Dim Abstand As Integer

                        Einz_Y_h_pos = 0
                        Einz_X_b = ((Me.Width / MesswertAnzahl))
                        Abstand = 6 'Abstand zwischen 2 Balken

                        For i = 0 To MesswertAnzahl - 1
                            'einzeln alle Balken berechnet
                            Dim t As Double
                            Dim o As Integer
                            t = MessWerte(i)
                            If GesamtWert = 0 Then t = 0
                            Select Case CHART_TYP
                                ' Bottom_to_Top puts the column top at o and draws to the bottom
                                ' edge. For Height 200 with value 30 and maximum 60, o = 200 - 100
                                ' - 1 = 99, and the clamp below trims the height from 199 to 100.
                                Case _CHART_TYP.Bar_Bottom_to_Top
                                    If GesamtWert = 0 Then
                                        o = Me.Height - 20
                                    Else
                                        o = Me.Height - CInt(t / MaxMessWert * Height) - 1
                                    End If
                                    Einz_Y_h = (Height - 1)
                                ' Top_to_Bottom hangs the column from the top: the scaled length
                                ' becomes the height and the top is set to 0, then raised to 1 by
                                ' the clamp below. Value 30 of 60 at Height 200 gives height 99.
                                Case _CHART_TYP.Bar_Top_to_Bottom
                                    If MaxMessWert = 0 Then
                                    Else
                                        o = CInt(t / MaxMessWert * Height) - 1
                                    End If
                                    Einz_Y_h = o
                                    o = 0
                            End Select
                            If GesamtWert = 0 Then
                            Else
                                ' A zero value with a positive total still gets a 3-pixel stub. t
                                ' is set to 1 so the drawing step below runs. For Height 200,
                                ' Bottom_to_Top gives top 196 and height 3.
                                If t = 0 Then
                                    Select Case CHART_TYP
                                        Case _CHART_TYP.Bar_Bottom_to_Top
                                            o = Me.Height - 4
                                        Case _CHART_TYP.Bar_Top_to_Bottom
                                            Einz_Y_h = 3
                                    End Select
                                    t = 1
                                End If
                            End If
                            ' Keeps the column inside the control, so top plus height never passes
                            ' Height - 1.
                            If o < 1 Then o = 1
                            If Einz_Y_h > Me.Height - 1 - o Then Einz_Y_h = Me.Height - 1 - o
                            ' Only a zero total reaches here with t = 0, and then no column is
                            ' drawn.
                            If t <> 0 Then
                                Dim r As Rectangle = New Rectangle(Einz_Y_h_pos, o, Einz_X_b - Abstand, Einz_Y_h)
                                Dim orgColor As Color
                                j = i Mod 14
                                orgColor = Farben(2 + j)
                                If Effects = 0 Then
                                    g.FillRectangle(Merke(New SolidBrush(orgColor)), r)
                                Else
                                    FillEffectRectangle(g, r, orgColor, BackColor, Effects, CHART_TYP)
                                End If

                                ' The outline in ForeColor is drawn only for square corners, that
                                ' is when Rounded is 0.
                                If Rounded = 0 Then
                                    g.DrawRectangle(Merke(New Pen(ForeColor)), r)
                                End If
                            End If
                            ' Advances by the full slot width. The 6-pixel gap comes only from the
                            ' narrower rectangle.
                            Einz_Y_h_pos = (Einz_Y_h_pos + Einz_X_b)
                        Next i

                        If Legende > 0 Then 'Legende anzeigen
                            'Winkel freigeschaltet
                            If Winkel > 0 Then
                                ' Same early overlays and screen copy as the single-bar legend
                                ' when labels are rotated. The Return after the loop skips the
                                ' shared tail.
                                If Darstellung_3D Then Draw3DBorder(Me, g, 1)

                                If Me.StatusAdresse.BitAnzahl > 0 Then
                                    Me.DrawInactive(g)
                                End If
                                If (Me.ValueIsInvalid) Then
                                    DrawInvalidOnlineValue(g, Width, Height, ForeColor)
                                End If
                                ' inputframe
                                If (Me.IsCurrentInputField AndAlso Not Me.bMouseDown) Then
                                    DrawInputFrame(g, Width, Height)
                                End If
                                e.Graphics.DrawImage(m_bmpOff, 0, 0)
                            End If

                            ' Recomputes each column's top and length for label placement. The
                            ' clamp here limits the length to Height - 2 instead of the drawing
                            ' pass's limit.
                            Einz_Y_h_pos = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim t As Double
                                t = MessWerte(i)
                                Dim o As Integer
                                If GesamtWert = 0 Then t = 0
                                Select Case CHART_TYP
                                    Case _CHART_TYP.Bar_Bottom_to_Top
                                        If GesamtWert = 0 Then
                                            o = Me.Height - 20
                                        Else
                                            o = Me.Height - CInt(t / MaxMessWert * Height) - 1
                                        End If
                                        Einz_Y_h = (Height - 1)
                                    Case _CHART_TYP.Bar_Top_to_Bottom
                                        If MaxMessWert = 0 Then
                                        Else
                                            o = CInt(t / MaxMessWert * Height) - 1
                                        End If
                                        Einz_Y_h = o
                                        o = 0
                                End Select
                                If o < 1 Then o = 1
                                If Einz_Y_h > Me.Height - 2 Then Einz_Y_h = Me.Height - 2
                                Dim s As String = ""
                                If Legende = 1 Then
                                    If GesamtWert = 0 Then
                                        s = Format$(0, "0.0")
                                    Else
                                        s = Format$(PercentValues(i), "0.0")
                                    End If
                                End If
                                If Legende = 2 Then
                                    If DatenTypAnzeige = 2 Then
                                        s = Format$(MessWerte(i), "0.0")
                                    Else
                                        s = Format$(MessWerte(i), "0")
                                    End If
                                End If
                                s = s & Einheit.TrimEnd
                                Dim MeasureString As SizeF
                                MeasureString = g.MeasureString(s, MyFont)
                                ' Unrotated labels sit at the column top for Bottom_to_Top. For
                                ' Top_to_Bottom they sit at the column end minus the font size
                                ' plus 10, so with size 10 and length 99 that is y 79. The result
                                ' is then kept at least size plus 10 from the bottom.
                                If Winkel = 0 Then
                                    Dim y As Integer = o
                                    If CHART_TYP = _CHART_TYP.Bar_Top_to_Bottom Then
                                        y = Einz_Y_h - CInt(MyFont.Size + 10)
                                        If y < MyFont.Size + 10 Then
                                            y = (MyFont.Size + 10)
                                        End If
                                    End If
                                    If y > Me.Height - (MyFont.Size + 10) Then
                                        y = Me.Height - CInt(MyFont.Size + 10)
                                    End If
                                    ' Centres the label in its slot. For example, slot x 100 width
                                    ' 100 with text width 40 gives x 130.
                                    Dim x As Integer = Einz_Y_h_pos + CInt((Einz_X_b - MeasureString.Width) / 2)
                                    'Sonst wird Wert 0 nicht angezeigt!
                                    If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                        ' Within the visibility rule this happens only when the
                                        ' total is zero, and a 4 x 4 swatch in the series colour
                                        ' marks the label.
                                        If MessWerte(i) = 0 Then
                                            j = i Mod 14
                                            g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), x - 4, y - 3, 4, 4)
                                        End If
                                        g.DrawString(s, MyFont, Merke(New SolidBrush(ForeColor)), x, y)
                                    End If
                                Else
                                    Dim tx As Integer
                                    Dim ty As Integer
                                    Dim hWnd As New System.IntPtr
                                    ' Anteil is the value's fraction of the maximum, kept at 0
                                    ' when the maximum is 0. The 180 and 270 degree placements use
                                    ' it to find the column end.
                                    Dim Anteil As Double = 0
                                    If MaxMessWert <> 0 Then Anteil = MessWerte(i) / MaxMessWert

                                    Select Case CHART_TYP
                                        ' Rotated positions for bottom-up columns. For 90 degrees,
                                        ' ty is the column top plus the text width, limited to
                                        ' Height and to at least the text width. For 270 degrees,
                                        ' ty is the column top from Anteil, kept within 0 and
                                        ' Height minus the text width.
                                        Case _CHART_TYP.Bar_Bottom_to_Top
                                            Select Case Winkel
                                                Case 1
                                                    tx = Einz_Y_h_pos + CInt((Einz_X_b - MeasureString.Height) / 2)
                                                    ty = o + CInt(MeasureString.Width)
                                                    If ty > Me.Height Then ty = Me.Height
                                                    If ty - MeasureString.Width < 0 Then ty = MeasureString.Width
                                                Case 2
                                                    tx = Einz_Y_h_pos + Einz_X_b - CInt((Einz_X_b - MeasureString.Width) / 2)

                                                    ty = CInt(Anteil * Me.Height) - 1
                                                    ty = (Me.Height - ty) + CInt(MeasureString.Height)
                                                Case 3
                                                    tx = Einz_Y_h_pos + CInt((Einz_X_b + MeasureString.Height) / 2)

                                                    ty = Me.Height - CInt(Anteil * Me.Height)
                                                    If ty < 0 Then ty = 0
                                                    If ty + MeasureString.Width > Me.Height Then ty = Me.Height - CInt(MeasureString.Width)
                                            End Select
                                        ' Rotated positions for top-down columns, using the column
                                        ' end CInt(Anteil * Height) - 1 as the reference.
                                        Case _CHART_TYP.Bar_Top_to_Bottom
                                            Select Case Winkel
                                                Case 1
                                                    tx = Einz_Y_h_pos + CInt((Einz_X_b - MeasureString.Height) / 2)
                                                    ty = CInt(Anteil * Me.Height) - 1
                                                    If ty - MeasureString.Width < 1 Then ty = MeasureString.Width
                                                Case 2
                                                    tx = Einz_Y_h_pos + Einz_X_b - CInt((Einz_X_b - MeasureString.Width) / 2)
                                                    ty = CInt(Anteil * Me.Height) - 1
                                                Case 3
                                                    tx = Einz_Y_h_pos + CInt((Einz_X_b + MeasureString.Height) / 2)
                                                    ty = CInt(Anteil * Me.Height) - 1
                                                    ty -= CInt(MeasureString.Width)
                                                    If ty < 0 Then ty = 0
                                            End Select
                                    End Select
                                    If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                        If MessWerte(i) = 0 Then
                                            j = i Mod 14
                                            g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), tx - 4, ty - 3, 4, 4)
                                        End If
                                        '' Ausgabe
                                        hWnd = IntPtr.Zero
                                        hWnd = GetHwnd(Me)
                                        DrawTextRotate(g, hWnd, s, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, Winkel * 90, tx, ty, Me.Width, Me.Height, DrawTextAlignment.RotateAlignment.Left)
                                    End If
                                End If
                                Einz_Y_h_pos = (Einz_Y_h_pos + Einz_X_b)
                            Next i

                            If Winkel > 0 Then
                                Return
                            End If
                        End If
                    End If
                Case _CHART_TYP.Bar_Left_to_Right, _CHART_TYP.Bar_Right_to_Left
                    ' Horizontal bars: each value gets a row Height / MesswertAnzahl tall, drawn 6
                    ' pixels shorter. Length is scaled against MaxMessWert. For Width 200 with
                    ' value 30 of 60, the length is 99, and Bar_Right_to_Left starts it at x 100.
                    If MesswertAnzahl > 0 And MaxMessWert > -1 Then
                        Dim Einz_X_l, Einz_X_r_pos As Integer
                        Dim Einz_X_r, Einz_Y_b As Integer
                        Dim Abstand As Integer

                        Einz_X_r_pos = 0
                        Einz_Y_b = ((Me.Height / MesswertAnzahl))
                        Abstand = 6 'Abstand zwischen 2 Balken

                        For i = 0 To MesswertAnzahl - 1
                            'einzeln alle Balken berechnet
                            Dim t As Double
                            t = MessWerte(i)
                            Select Case CHART_TYP
                                Case _CHART_TYP.Bar_Left_to_Right
                                    Einz_X_l = 0
                                    ' With a zero total every clamped value is zero, so t stays 0
                                    ' and the row is skipped by the check below.
                                    If GesamtWert = 0 Then
                                    Else
                                        Einz_X_r = CInt(t / MaxMessWert * Width) - 1
                                    End If

                                Case _CHART_TYP.Bar_Right_to_Left
                                    If GesamtWert = 0 Then
                                    Else
                                        Einz_X_l = Width - CInt(t / MaxMessWert * Width)
                                        Einz_X_r = CInt(t / MaxMessWert * Width) - 1
                                    End If
                            End Select
                            If GesamtWert = 0 Then
                            Else
                                ' A zero value with a positive total gets stub rectangle values,
                                ' and t is set to 1 so it is still drawn.
                                If t = 0 Then
                                    Select Case CHART_TYP
                                        Case _CHART_TYP.Bar_Left_to_Right
                                            Einz_X_r = 2
                                            Einz_X_l = 1
                                        Case _CHART_TYP.Bar_Right_to_Left
                                            Einz_X_l = Width - 4
                                            Einz_X_r = Width - 3
                                    End Select
                                    t = 1
                                End If
                            End If
                            ' Keeps the left edge at or after 0 and limits the value used as the
                            ' rectangle width to Width - 1.
                            If Einz_X_l < 0 Then Einz_X_l = 0
                            If Einz_X_r > (Width - 1) Then Einz_X_r = Width - 1

                            If t <> 0 Then
                                ' Rectangle takes x, y, width and height, so Einz_X_r is the bar
                                ' length and the row height minus the gap is the thickness.
                                Dim r As Rectangle = New Rectangle(Einz_X_l, Einz_X_r_pos, Einz_X_r, Einz_Y_b - Abstand)
                                Dim orgColor As Color
                                j = i Mod 14
                                orgColor = Farben(2 + j)
                                If Effects = 0 Then
                                    g.FillRectangle(Merke(New SolidBrush(orgColor)), r)
                                Else
                                    FillEffectRectangle(g, r, orgColor, BackColor, Effects, CHART_TYP)
                                End If
                                If Rounded = 0 Then
                                    g.DrawRectangle(Merke(New Pen(ForeColor)), r)
                                End If
                            End If
                            Einz_X_r_pos = (Einz_X_r_pos + Einz_Y_b)
                        Next i
                        If Legende > 0 Then 'Legende anzeigen
                            ' Labels for horizontal bars are never rotated, and this branch does
                            ' not read Winkel.
                            Einz_X_r_pos = 0
                            For i = 0 To MesswertAnzahl - 1
                                Dim t As Double
                                t = MessWerte(i)
                                Dim o As Integer
                                Dim p As Integer
                                Select Case CHART_TYP
                                    Case _CHART_TYP.Bar_Left_to_Right
                                        o = 0
                                        If GesamtWert = 0 Then
                                        Else
                                            p = CInt(t / MaxMessWert * Width) - 1
                                        End If
                                    Case _CHART_TYP.Bar_Right_to_Left
                                        If GesamtWert = 0 Then
                                            o = Width - 40
                                        Else
                                            o = Width - CInt(t / MaxMessWert * Width)
                                            p = CInt(t / MaxMessWert * Width) - 1
                                        End If
                                End Select
                                Dim s As String = ""
                                If Legende = 1 Then
                                    If GesamtWert = 0 Then
                                        s = Format$(0, "0.0")
                                    Else
                                        s = Format$(PercentValues(i), "0.0")
                                    End If
                                End If
                                If Legende = 2 Then
                                    If DatenTypAnzeige = 2 Then
                                        s = Format$(MessWerte(i), "0.0")
                                    Else
                                        s = Format$(MessWerte(i), "0")
                                    End If
                                End If
                                ' Here the unit is trimmed at both ends, while the other legends
                                ' trim only the end.
                                s &= Einheit.Trim
                                Dim y As Integer = Einz_X_r_pos
                                ' Centres a 16-pixel text line in the row. For example, a 50-pixel
                                ' row at y 100 gives y 117.
                                y = Einz_X_r_pos + CInt((Einz_Y_b - 16) / 2)
                                Dim x As Integer
                                ' Left_to_Right places the text 12 pixels per character before the
                                ' bar end, and Right_to_Left places it 2 pixels right of the bar
                                ' start.
                                If CHART_TYP = _CHART_TYP.Bar_Left_to_Right Then
                                    x = p - (s.Length * 12)
                                End If
                                If CHART_TYP = _CHART_TYP.Bar_Right_to_Left Then
                                    x = o + 2
                                End If
                                ' Keeps x between len * (font size + 2) and Width minus the same
                                ' amount. For "25.0%" with size 10, that range is 60 to Width -
                                ' 60. The lower bound is checked last and wins on narrow controls.
                                If x > (Width - (s.Length * (MyFont.Size + 2))) Then
                                    x = Width - CInt(s.Length * (MyFont.Size + 2))
                                End If
                                If x < (s.Length * (MyFont.Size + 2)) Then
                                    x = (s.Length * (MyFont.Size + 2))
                                End If
                                'Sonst wird Wert 0 nicht angezeigt!
                                If (MessWerte(i) <> 0 And GesamtWert > 0) Or (GesamtWert = 0) Then
                                    If MessWerte(i) = 0 And GesamtWert = 0 Then
                                        j = i Mod 14
                                        g.FillRectangle(Merke(New SolidBrush(Farben(2 + j))), x - 4, y - 3, 4, 4)
                                    End If
                                    g.DrawString(s, MyFont, Merke(New SolidBrush(ForeColor)), x, y)
                                End If
                                Einz_X_r_pos = (Einz_X_r_pos + Einz_Y_b)
                            Next
                        End If
                    End If
            End Select
            ' Disposes the font and clears the reference, so the Finally block does not dispose it
            ' a second time.
            If MyFont IsNot Nothing Then
                MyFont.Dispose()
                MyFont = Nothing
            End If
            ' Shared tail: border, inactive mark, invalid-value mark and input frame go on top of
            ' the chart. Then the bitmap is copied to the screen. Rotated bar legends return
            ' before reaching it.
            If Darstellung_3D Then
                Draw3DBorder(Me, g, 1)
            End If

            If Me.StatusAdresse.BitAnzahl > 0 Then
                Me.DrawInactive(g)
            End If
            If (Me.ValueIsInvalid) Then
                DrawInvalidOnlineValue(g, Width, Height, ForeColor)
            End If
            ' inputframe
            If (Me.IsCurrentInputField AndAlso Not Me.bMouseDown) Then
                DrawInputFrame(g, Width, Height)
            End If

            e.Graphics.DrawImage(m_bmpOff, 0, 0)
SWBeenden:
        Catch ex As Exception
            ' The exception text is stored only in a local. The paint ends without copying the
            ' bitmap, so the screen keeps its previous content.
            Dim s As String
            s = ex.ToString
            s = s

        Finally
            ' Disposes every pen and brush registered through Merke during this paint and empties
            ' the list, so the next paint starts with none. The font and the bitmap's Graphics are
            ' released as well.
            For Each o As IDisposable In m_GdiObjekte
                o.Dispose()
            Next
            m_GdiObjekte.Clear()
            If MyFont IsNot Nothing Then MyFont.Dispose()
            If g IsNot Nothing Then g.Dispose()
        End Try
    End Sub
#End Region

#Region "stuff"

    ''' <summary>
    ''' Builds the text font for the current language. When FieldFontEx has more than 3 entries, the
    ''' entry at AktuelleSprache supplies the font number, flags and size. Otherwise the project
    ''' arrays are used with the language index capped at 2. Any failure, such as a missing index or
    ''' invalid font arguments, returns Nothing.
    ''' </summary>
    Public Function HoleSchriftart() As System.Drawing.Font
        Dim s As String
        Dim FieldFontAvaible As Boolean = False

        Dim MyFont As Font
        Dim Style As FontStyle
        Try

            s = ""

            If FieldFontEx Is Nothing Then
                FieldFontAvaible = False
            Else
                If FieldFontEx.Length > 3 Then
                    FieldFontAvaible = True
                End If
            End If
            If Not FieldFontAvaible Then

                Dim AktSprache As Integer
                AktSprache = Projekt.AktuelleSprache
                ' Languages above 2 use slot 2 of the project font arrays. The FieldFontEx branch
                ' below uses AktuelleSprache without this cap.
                If AktSprache > 2 Then AktSprache = 2
                s = Schriftarten(AktSprache)

                ' Flag bits 1, 2, 4 and 8 add bold, italic, strikeout and underline. For example,
                ' 5 gives Bold Or Strikeout. Style starts as Regular, so 0 keeps a plain font.
                If Textparameter(AktSprache) And 1 Then Style = FontStyle.Bold
                If Textparameter(AktSprache) And 2 Then Style = Style Or FontStyle.Italic
                If Textparameter(AktSprache) And 4 Then Style = Style Or FontStyle.Strikeout
                If Textparameter(AktSprache) And 8 Then Style = Style Or FontStyle.Underline

                MyFont = New Font(s, Schriftgrößen(AktSprache), Style)

            Else

                ' The font name comes from glbFieldFontList at the entry's FontNR, while size and
                ' flags come from the same FieldFontEx entry.
                s = glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR)
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1 Then Style = FontStyle.Bold
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2 Then Style = Style Or FontStyle.Italic
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4 Then Style = Style Or FontStyle.Strikeout
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8 Then Style = Style Or FontStyle.Underline

                MyFont = New Font(s, FieldFontEx(Projekt.AktuelleSprache).Fontsize, Style)

            End If
            Return (MyFont)
        Catch ex As Exception
        End Try
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Same selection of size and style flags as HoleSchriftart, but the family is always the fixed
    ''' name set below. OnPaint uses it when the configured font cannot be created. It also returns
    ''' Nothing on any failure.
    ''' </summary>
    Public Function HoleErsatzSchriftart() As System.Drawing.Font
        Dim s As String
        Dim FieldFontAvaible As Boolean = False

        Dim MyFont As Font
        Dim Style As FontStyle
        Try

            s = "Microsoft Sans Serif"

            If FieldFontEx Is Nothing Then
                FieldFontAvaible = False
            Else
                If FieldFontEx.Length > 3 Then
                    FieldFontAvaible = True
                End If
            End If
            If Not FieldFontAvaible Then

                Dim AktSprache As Integer
                AktSprache = Projekt.AktuelleSprache
                If AktSprache > 2 Then AktSprache = 2
                If Textparameter(AktSprache) And 1 Then Style = FontStyle.Bold
                If Textparameter(AktSprache) And 2 Then Style = Style Or FontStyle.Italic
                If Textparameter(AktSprache) And 4 Then Style = Style Or FontStyle.Strikeout
                If Textparameter(AktSprache) And 8 Then Style = Style Or FontStyle.Underline

                MyFont = New Font(s, Schriftgrößen(AktSprache), Style)

            Else
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 1 Then Style = FontStyle.Bold
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 2 Then Style = Style Or FontStyle.Italic
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 4 Then Style = Style Or FontStyle.Strikeout
                If FieldFontEx(Projekt.AktuelleSprache).FontParameter And 8 Then Style = Style Or FontStyle.Underline

                MyFont = New Font(s, FieldFontEx(Projekt.AktuelleSprache).Fontsize, Style)

            End If
            Return (MyFont)
        Catch ex As Exception
        End Try
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Spezialeffekte als Zeichnung auf einen Background 
    ''' </summary>
    Private Function FillEffectRectangle(ByVal g As Drawing.Graphics, ByVal MyRect As System.Drawing.Rectangle, ByVal fCol As System.Drawing.Color, ByVal bCol As System.Drawing.Color, ByVal e As FieldEffect, ByVal Orientierung As Integer) As Integer
        '0=Effekt unwirksam
        If Effects = 0 Then Return (0)
        ' Paints MyRect with the effect chosen by e. The early exit tests the Effects member,
        ' while the Select uses parameter e, and OnPaint passes Effects as e, so the two agree
        ' there. Orientation 2, 6 and 7 splits the rectangle by height, and 3, 4 and 5 by width.
        ' The function returns 0 in every path.
        Dim x As Integer = MyRect.Left
        Dim y As Integer = MyRect.Top
        Dim w As Integer = MyRect.Width
        Dim h As Integer = MyRect.Height

        Select Case e
            ' Fills with bCol, then shades the outer thirds from bCol toward fCol at brightness 80
            ' and back, leaving the middle third plain. For h 90, the bands are y to y + 30 and y
            ' + 60 to y + 90.
            Case FieldEffect.Metallic_1
                Dim mybrush As New System.Drawing.SolidBrush(bCol)
                g.FillRectangle(mybrush, x, y, w, h)
                mybrush.Dispose()
                mybrush = Nothing
                Select Case Orientierung
                    Case 2, 6, 7
                        'von oben nach unten
                        'Mitte 
                        Gradient(g, x, y, w, CInt(h / 3), bCol, BrightnessColor(fCol, 80), 0)
                        'untere hälfte
                        Gradient(g, x, y + CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(fCol, 80), bCol, 0)
                    Case 3, 4, 5
                        'von links nach rechts
                        Gradient(g, x, y, CInt(w / 3), h, bCol, BrightnessColor(fCol, 80), 1)
                        Gradient(g, x + CInt(w / 3 * 2), y, CInt(w / 3), h, BrightnessColor(fCol, 80), bCol, 1)
                End Select
            ' Two halves with no base fill. Special colours take four stops from GetColors, and
            ' fall back to solid fCol if fewer come back. Other colours run from brightness 80 to
            ' 150 in the top half and from 150 to 70 in the bottom half.
            Case FieldEffect.Metallic_2
                If IsSpecialColor(fCol) Then
                    Dim c() As Color
                    c = GetColors(fCol, e)
                    If c IsNot Nothing AndAlso c.Length >= 4 Then
                        Select Case Orientierung
                            Case 2, 6, 7
                                'von oben nach unten
                                'obere hälfte bis mitte
                                Gradient(g, x, y, w, CInt(h / 2), c(0), c(1), 0)
                                'mitte bis unten
                                Gradient(g, x, y + CInt(h / 2), w, CInt(h / 2), c(2), c(3), 0)
                            Case 3, 4, 5
                                'von links nach rechts
                                'obere hälfte bis mitte
                                Gradient(g, x, y, CInt(w / 2), h, c(0), c(1), 1)
                                'mitte bis unten
                                Gradient(g, x + CInt(w / 2), y, CInt(w / 2), h, c(2), c(3), 1)
                        End Select
                    Else
                        Dim mybrush As New System.Drawing.SolidBrush(fCol)
                        g.FillRectangle(mybrush, MyRect)
                        mybrush.Dispose()
                    End If
                    c = Nothing
                Else
                    Select Case Orientierung
                        Case 2, 6, 7
                            'von oben nach unten
                            'obere hälfte bis mitte
                            Gradient(g, x, y, w, CInt(h / 2), BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 0)
                            'mitte bis unten
                            Gradient(g, x, y + CInt(h / 2), w, CInt(h / 2), BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 0)
                        Case 3, 4, 5
                            'von links nach rechts
                            'obere hälfte bis mitte
                            Gradient(g, x, y, CInt(w / 2), h, BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 1)
                            'mitte bis unten
                            Gradient(g, x + CInt(w / 2), y, CInt(w / 2), h, BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 1)
                    End Select
                End If
            ' Solid fCol base with the outer thirds shaded toward a lighter tone, either the first
            ' GetColors entry or brightness 180. For a special colour with an empty palette, only
            ' the solid fill remains.
            Case FieldEffect.Metallic_3
                Dim mybrush As New System.Drawing.SolidBrush(fCol)
                g.FillRectangle(mybrush, x, y, w, h)
                mybrush.Dispose()
                mybrush = Nothing

                mybrush = New System.Drawing.SolidBrush(fCol)
                g.FillRectangle(mybrush, x, y, w, h)
                mybrush.Dispose()
                mybrush = Nothing

                If IsSpecialColor(fCol) Then
                    Dim c() As Color
                    c = GetColors(fCol, e)
                    If c IsNot Nothing AndAlso c.Length >= 1 Then
                        Select Case Orientierung
                            Case 2, 6, 7
                                'von oben nach unten
                                'mitte bis unten
                                Gradient(g, x, y, w, CInt(h / 3), fCol, c(0), 0)
                                'untere hälfte bis unten
                                Gradient(g, x, y + CInt(h / 3 * 2), w, CInt(h / 3), c(0), fCol, 0)
                            Case 3, 4, 5
                                'von links nach rechts
                                Gradient(g, x, y, CInt(w / 3), h, fCol, c(0), 1)
                                Gradient(g, x + CInt(w / 3 * 2), y, CInt(w / 3), h, c(0), fCol, 1)
                        End Select
                    End If
                    c = Nothing
                Else
                    Select Case Orientierung
                        Case 2, 6, 7
                            'von oben nach unten
                            'mitte bis unten
                            Gradient(g, x, y, w, CInt(h / 3), fCol, BrightnessColor(fCol, 180), 0)
                            'untere hälfte bis unten
                            Gradient(g, x, y + CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(fCol, 180), fCol, 0)
                        Case 3, 4, 5
                            'von links nach rechts
                            Gradient(g, x, y, CInt(w / 3), h, fCol, BrightnessColor(fCol, 180), 1)
                            Gradient(g, x + CInt(w / 3 * 2), y, CInt(w / 3), h, BrightnessColor(fCol, 180), fCol, 1)
                    End Select
                End If
            ' bCol base, then two halves mirrored around the middle: from the palette colour or
            ' brightness 200 down to fCol or brightness 60, and back again.
            Case FieldEffect.Metallic_4
                Dim mybrush As New System.Drawing.SolidBrush(bCol)
                g.FillRectangle(mybrush, x, y, w, h)
                mybrush.Dispose()
                mybrush = Nothing
                If IsSpecialColor(fCol) Then
                    Dim c() As Color
                    c = GetColors(fCol, e)
                    If c IsNot Nothing AndAlso c.Length >= 1 Then
                        Select Case Orientierung
                            Case 2, 6, 7
                                'von oben nach unten
                                'obere hälfte bis mitte
                                Gradient(g, x, y, w, CInt(h / 2), c(0), fCol, 0)
                                'untere hälfte bis unten
                                Gradient(g, x, y + CInt(h / 2), w, CInt(h / 2), fCol, c(0), 0)
                            Case 3, 4, 5
                                'von links nach rechts
                                'obere hälfte bis mitte
                                Gradient(g, x, y, CInt(w / 2), h, c(0), fCol, 1)
                                'untere hälfte bis unten
                                Gradient(g, x + CInt(w / 2), y, CInt(w / 2), h, fCol, c(0), 1)
                        End Select
                    End If
                    c = Nothing
                Else
                    Select Case Orientierung
                        Case 2, 6, 7
                            'von oben nach unten
                            'obere hälfte bis mitte
                            Gradient(g, x, y, w, CInt(h / 2), BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 0)
                            'untere hälfte bis unten
                            Gradient(g, x, y + CInt(h / 2), w, CInt(h / 2), BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 0)
                        Case 3, 4, 5
                            'von links nach rechts
                            'obere hälfte bis mitte
                            Gradient(g, x, y, CInt(w / 2), h, BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 1)
                            'untere hälfte bis unten
                            Gradient(g, x + CInt(w / 2), y, CInt(w / 2), h, BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 1)
                    End Select
                End If
            ' Solid fCol with only the first half shaded toward a lighter tone, so the second half
            ' stays plain fCol.
            Case FieldEffect.Glass
                Dim mybrush As New System.Drawing.SolidBrush(fCol)
                g.FillRectangle(mybrush, x, y, w, h)
                mybrush.Dispose()
                mybrush = Nothing

                If IsSpecialColor(fCol) Then
                    Dim c() As Color
                    c = GetColors(fCol, e)
                    If c IsNot Nothing AndAlso c.Length >= 1 Then
                        Select Case Orientierung
                            Case 2, 6, 7
                                'von oben nach unten
                                'obere hälfte bis mitte
                                Gradient(g, x, y, w, CInt(h / 2), fCol, c(0), 0)
                            Case 3, 4, 5
                                'von links nach rechts
                                'obere hälfte bis mitte
                                Gradient(g, x, y, CInt(w / 2), h, fCol, c(0), 1)
                        End Select
                    End If
                    c = Nothing
                Else
                    Select Case Orientierung
                        Case 2, 6, 7
                            'von oben nach unten
                            'obere hälfte bis mitte
                            Gradient(g, x, y, w, CInt(h / 2), fCol, BrightnessColor(fCol, 200), 0)
                        Case 3, 4, 5
                            'von links nach rechts
                            'obere hälfte bis mitte
                            Gradient(g, x, y, CInt(w / 2), h, fCol, BrightnessColor(fCol, 200), 1)
                    End Select
                End If
            ' Any other effect clears the whole drawing surface with bCol, not only MyRect, which
            ' erases everything drawn on the bitmap before it.
            Case Else
                g.Clear(bCol)

        End Select
    End Function
    ''' <summary>
    ''' Disposables created during the current paint. OnPaint's Finally block disposes and clears
    ''' them.
    ''' </summary>
    Private m_GdiObjekte As New System.Collections.Generic.List(Of IDisposable)
    ''' <summary>
    ''' Registers the object and returns it unchanged, so pens and brushes can be created inline
    ''' inside draw calls and still be released after the paint. It does not check for Nothing or
    ''' duplicates.
    ''' </summary>
    Private Function Merke(Of T As IDisposable)(ByVal o As T) As T
        m_GdiObjekte.Add(o)
        Return o
    End Function
    ''' <summary>
    ''' Approximates a sector with a polygon: the centre, then one point per degree from StartGrad
    ''' to Zielgrad at Radius, then the centre again. Screen y grows downward, so rising angles turn
    ''' clockwise. Exceptions are swallowed and the sector is simply not drawn.
    ''' </summary>
    Private Sub FillPie(ByRef gr As Graphics, ByVal b As Brush, ByVal x As Integer, ByVal y As Integer, ByVal Radius As Integer, ByVal StartGrad As Single, ByVal Zielgrad As Single, Optional ByVal Border As Boolean = False)
        Try
            Dim accuracy As Single = 1.0
            Dim Counter As Integer = 0
            Dim AnzahlPunkte As Integer
            ' The point count follows the span rounded to whole degrees. For 0 to 90 that gives 90
            ' and an array of 93 points: the centre at 0, the arc at 1 to 91 and the centre at 92.
            AnzahlPunkte = Math.Abs(StartGrad - Zielgrad) * (1 / accuracy)
            Dim m_Pts(0 To AnzahlPunkte + 2) As System.Drawing.Point
            m_Pts(0).X = x
            m_Pts(0).Y = y
            For xx As Single = StartGrad To Zielgrad Step accuracy
                Dim posX, posY As Single
                posX = x + CInt(Math.Cos(xx * ANGLE_MULTIPLY) * Radius)
                posY = y + CInt(Math.Sin(xx * ANGLE_MULTIPLY) * Radius)

                ' Guards keep writes inside the array when rounding the span yields one more loop
                ' step than slots.
                If (Counter + 1) < m_Pts.Length Then
                    m_Pts(Counter + 1).X = CInt(posX)
                    m_Pts(Counter + 1).Y = CInt(posY)
                End If
                Counter += 1
            Next xx
            If Counter > AnzahlPunkte + 1 Then Counter = AnzahlPunkte
            ' Closes the outline at the centre. The second centre point is written only when a
            ' slot remains, and for 0 to 90 it does not fit and is skipped.
            If Counter + 1 < m_Pts.Length Then
                m_Pts(Counter + 1).X = x
                m_Pts(Counter + 1).Y = y
            End If
            'mittelpunkt
            If Counter + 2 < m_Pts.Length Then
                m_Pts(Counter + 2).X = x
                m_Pts(Counter + 2).Y = y
            End If
            gr.FillPolygon(b, m_Pts)
            If Border Then
                gr.DrawPolygon(New Pen(Drawing.Color.DarkGray, 1), m_Pts)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a ring segment as one polygon: the outer arc forward at Radius, then the inner arc
    ''' backward at Radius / 2. It has no Try of its own, so exceptions reach OnPaint's Catch.
    ''' </summary>
    Private Sub FillRingPie(ByRef gr As Graphics, ByVal b As Brush, ByVal x As Integer, ByVal y As Integer, ByVal Radius As Integer, ByVal StartGrad As Single, ByVal Zielgrad As Single, Optional ByVal Border As Boolean = False)
        Dim accuracy As Single = 1.0
        Dim Counter As Integer = 0
        Dim AnzahlPunkte As Integer
        ' Two arcs need room for twice the span. For 0 to 90 that gives 180 and an array of 182
        ' points, which the 91 outer and 91 inner points fill exactly.
        AnzahlPunkte = Math.Abs(StartGrad - Zielgrad) * (1 / accuracy) * 2
        Dim m_Pts(0 To AnzahlPunkte + 1) As System.Drawing.Point
        Dim posX As Single = x + CInt(Math.Cos(StartGrad * ANGLE_MULTIPLY) * Radius)
        Dim posY As Single = y + CInt(Math.Sin(StartGrad * ANGLE_MULTIPLY) * Radius)
        ' The last two slots are preset to the outer start point. The inner arc may overwrite them
        ' when it fills the array, and FillPolygon closes the outline back to the first point in
        ' any case.
        m_Pts(m_Pts.Length - 1).X = CInt(posX)
        m_Pts(m_Pts.Length - 1).Y = CInt(posY)
        m_Pts(m_Pts.Length - 2).X = CInt(posX)
        m_Pts(m_Pts.Length - 2).Y = CInt(posY)

        For xx As Single = StartGrad To Zielgrad Step accuracy
            posX = x + CInt(Math.Cos(xx * ANGLE_MULTIPLY) * Radius)
            posY = y + CInt(Math.Sin(xx * ANGLE_MULTIPLY) * Radius)
            If Counter < m_Pts.Length Then
                m_Pts(Counter).X = CInt(posX)
                m_Pts(Counter).Y = CInt(posY)
            End If
            ' Counter stops at the last index, so once the array is full, further points overwrite
            ' that final slot instead of overflowing.
            If Counter < m_Pts.Length - 1 Then
                Counter += 1
            End If
        Next xx
        ' Inner arc at half radius from Zielgrad back to StartGrad. For radius 45 and angle 0,
        ' that is x + 22 or x + 23 after rounding 22.5.
        For xx As Single = Zielgrad To StartGrad Step -accuracy
            posX = x + CInt(Math.Cos(xx * ANGLE_MULTIPLY) * Radius / 2)
            posY = y + CInt(Math.Sin(xx * ANGLE_MULTIPLY) * Radius / 2)
            If Counter < m_Pts.Length Then
                m_Pts(Counter).X = CInt(posX)
                m_Pts(Counter).Y = CInt(posY)
            End If
            If Counter < m_Pts.Length - 1 Then
                Counter += 1
            End If
        Next xx
        Try
            ' Writes the centre after the arcs only when slots are left. For a span of whole
            ' degrees the arcs use every slot, so both writes are skipped.
            If Counter > AnzahlPunkte + 1 Then Counter = AnzahlPunkte
            If Counter + 1 < m_Pts.Length Then
                m_Pts(Counter + 1).X = x
                m_Pts(Counter + 1).Y = y
            End If
            If Counter + 2 < m_Pts.Length Then
                m_Pts(Counter + 2).X = x
                m_Pts(Counter + 2).Y = y
            End If
        Catch ex As Exception

        End Try
        gr.FillPolygon(b, m_Pts)
        If Border Then
            gr.DrawPolygon(New Pen(Drawing.Color.DarkGray, 1), m_Pts)
        End If
    End Sub ' FillRingPie
#End Region

End Class
