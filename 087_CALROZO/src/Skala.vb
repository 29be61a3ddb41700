' Draws a scale control that shows either a numeric axis or a row of category labels, alongside a
' bar split into coloured bands at two limit values, and marks one or more current values with a
' symbol, their number or both. Aktualisieren reads the range, the limits and the current value
' from process addresses, sets the change flags and calls Invalidate when anything differs. When
' no main address is set, it instead keeps the values that SetCurrentValues, SetXValues, SetMin
' and SetMax pushed in. OnPaint composes every frame off-screen. The bands and the Y axis live in
' a cached background bitmap that is rebuilt only after a flag, a move or a resize. The X axis
' labels, value markers and overlays are drawn fresh on each paint. getFont rebuilds the font when
' the project language changes, and Dispose releases the bitmaps and the font.
Partial Public Class Skala
    Inherits CSteuerelement

    Const TEXTBORDER As Integer = 2
    ''' <summary>
    ''' Cached background holding the background image, the background symbol, the limit bands and
    ''' the Y axis; OnPaint reuses it until a change flag is set or the control moves or changes
    ''' size.
    ''' </summary>
    Dim pr_backgroundBMP As Bitmap
    ''' <summary>
    ''' Off-screen frame that OnPaint builds on every paint and copies to the screen with a single
    ''' DrawImage; it is kept between paints and recreated when its size no longer matches
    ''' ClientSize.
    ''' </summary>
    Dim pr_tmpBMP As Bitmap

    ''' <summary>
    ''' Limit addresses; the coloured bands are drawn only when both have a BitAnzahl above zero.
    ''' </summary>
    Dim pr_MinGWAdresse As PVADR
    Dim pr_MaxGWAdresse As PVADR
    ''' <summary>
    ''' When True, Aktualisieren multiplies the range and limit values by Faktor, except when Faktor
    ''' is 0 or 1.
    ''' </summary>
    Dim m_NebenAdressenBerechnung As Boolean
    Dim pr_position As SkalaPosition
    Dim pr_textAlign As SkalaTextAlign
    ''' <summary>
    ''' Chooses whether OnPaint marks the current values with nothing, a symbol, the number, or the
    ''' symbol followed by the number.
    ''' </summary>
    Dim pr_currentValueDisplay As LineWriterBehaviour
    Dim pr_backcolor As System.Drawing.Color
    Dim pr_col1 As Color
    Dim pr_col2 As Color
    Dim pr_GradientFill As Boolean
    Dim pr_labelSkala As Boolean
    Dim pr_mode3D As Boolean
    ''' <summary>
    ''' Text number that drawYAxis passes to GetFieldtext to get the caption.
    ''' </summary>
    Dim pr_textNr As Integer
    Dim pr_backgroundsymbol As Object
    Dim pr_currentValueSymbol As Object
    Dim pr_currentFont As System.Drawing.Font
    ''' <summary>
    ''' Per-language fallback font settings with indexes 0 to 2; getFont reads them only when
    ''' FieldFontEx has three or fewer entries.
    ''' </summary>
    Dim pr_Schriftarten(2) As String
    Dim pr_Schriftgrößen(2) As Integer
    Dim pr_TextParameter(2) As Integer

    ''' <summary>
    ''' Start inverted so that the first value passed through SetCurrentValues, SetMin or SetMax
    ''' replaces both bounds; for example, a first value of 5 becomes both the maximum and the
    ''' minimum.
    ''' </summary>
    Dim pr_maxValue As Single = [Single].MinValue
    Dim pr_minValue As Single = [Single].MaxValue
    ''' <summary>
    ''' Lower and upper limit values; the part of the range below pr_minGrenz is filled with Color1
    ''' and the part above pr_maxGrenz with Color2.
    ''' </summary>
    Dim pr_minGrenz As Single
    Dim pr_maxGrenz As Single
    ''' <summary>
    ''' Dirty flags. Aktualisieren sets them, and OnPaint clears them when it rebuilds the cached
    ''' background.
    ''' </summary>
    Dim pr_GWChanged As Boolean
    Dim pr_minMaxChanged As Boolean
    ''' <summary>
    ''' Display mode that GetPVValue and Aktualisieren use for addresses wider than 16 bits,
    ''' comparing it with the Fließkomma and Hexadezimal values.
    ''' </summary>
    Dim pr_AnzeigeAls As Integer
    ''' <summary>
    ''' Marker colour for each entry of pr_values, matched by index; a value with no colour at its
    ''' index is drawn in ForeColor.
    ''' </summary>
    Dim pr_colors As List(Of Color)

    ''' <summary>
    ''' Category labels drawn by drawXAxis; each one is a copy of a string passed to SetXValues.
    ''' </summary>
    Dim pr_stringValues As List(Of String)
    ''' <summary>
    ''' Current values to mark. When a main address is configured, Aktualisieren keeps the live
    ''' value in index 0.
    ''' </summary>
    Dim pr_values As List(Of Double)
    ''' <summary>
    ''' Set by SetCurrentValues and SetXValues so that the next Aktualisieren invalidates the
    ''' control; Aktualisieren clears it afterwards.
    ''' </summary>
    Dim pr_newValuesFromDBReport As Boolean
    ''' <summary>
    ''' Once True, OnPaint draws the label axis through drawXAxis instead of the numeric Y axis and
    ''' the value markers. pr_axisModeChanged forces one background rebuild, so the Y axis is no
    ''' longer baked into the cached bitmap.
    ''' </summary>
    Dim pr_xAxisMode As Boolean
    Dim pr_axisModeChanged As Boolean
    ''' <summary>
    ''' X axis geometry from SetXValues: the pixel length and start offset of the label axis and
    ''' whether labels run from the far edge backwards.
    ''' </summary>
    Dim pr_xAxisWidth As Integer
    Dim pr_xAxisOffset As Integer
    Dim pr_xAxisReverse As Boolean
    Dim pr_zoomed As Boolean
    ''' <summary>
    ''' When pr_valuesVisible is 0 and both pr_zoomed and pr_dateRangeSelected are False, drawXAxis
    ''' uses its automatic label spacing; otherwise it spaces labels by the pixel width per value.
    ''' </summary>
    Dim pr_dateRangeSelected As Boolean
    Dim pr_gridWidth As Integer
    ''' <summary>
    ''' Label index step requested by the caller; in automatic mode drawXAxis increases it in place
    ''' until labels no longer overlap.
    ''' </summary>
    Dim pr_labelingStepping As Integer

    ''' <summary>
    ''' Language index the current font was built for; compared with Projekt.AktuelleSprache to
    ''' decide when getFont must rebuild it.
    ''' </summary>
    Dim pr_lastLanguage As Integer
    Dim pr_valuesVisible As Integer = 0
    ''' <summary>
    ''' Set by a right mouse-up and cleared at the end of each drawXAxis call.
    ''' </summary>
    Dim pr_rightClicked As Boolean = False

    ''' <summary>
    ''' Expose the base-class address fields under these names; Aktualisieren reads the current
    ''' value, the range and the limits through them.
    ''' </summary>
    Public Property Adresse() As PVADR
        Get
            Return Me.PVADResse
        End Get
        Set(ByVal Value As PVADR)
            Me.PVADResse = Value

        End Set
    End Property
    Public Property MinWertAdresse() As PVADR
        Get
            Return Me.MinAdresse
        End Get
        Set(ByVal Value As PVADR)
            Me.MinAdresse = Value

        End Set
    End Property
    Public Property MaxWertAdresse() As PVADR
        Get
            Return Me.MaxAdresse
        End Get
        Set(ByVal Value As PVADR)
            Me.MaxAdresse = Value

        End Set
    End Property

    ''' <summary>
    ''' Only the address is stored here; Aktualisieren reads the limit value behind it on every
    ''' update.
    ''' </summary>
    Public Property MinGWAdresse() As PVADR
        Get
            Return Me.pr_MinGWAdresse
        End Get
        Set(ByVal Value As PVADR)
            Me.pr_MinGWAdresse = Value

        End Set
    End Property
    Public Property MaxGWAdresse() As PVADR
        Get
            Return Me.pr_MaxGWAdresse
        End Get
        Set(ByVal Value As PVADR)
            Me.pr_MaxGWAdresse = Value

        End Set
    End Property
    Public Property NebenAdressenBerechnung() As Boolean
        Get
            Return Me.m_NebenAdressenBerechnung
        End Get

        Set(ByVal Value As Boolean)
            Me.m_NebenAdressenBerechnung = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer and compared with the AnzeigeAlsPV values Fließkomma and
    ''' Hexadezimal when a wide address is read.
    ''' </summary>
    Public Property Anzeige() As Integer
        Get
            Return Me.pr_AnzeigeAls
        End Get
        Set(ByVal Value As Integer)
            Me.pr_AnzeigeAls = Value

        End Set
    End Property


    ''' <summary>
    ''' Only widens the lower bound: a smaller value replaces pr_minValue, and a larger one is
    ''' ignored unless force is True. For example, with a minimum of 10, SetMin(12, False) keeps 10
    ''' and SetMin(12, True) sets 12. No change flag is set here.
    ''' </summary>
    Public Sub SetMin(ByVal minValue As Single, ByVal force As Boolean)
        If minValue < Me.pr_minValue Or force Then
            Me.pr_minValue = minValue
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SetMin for the upper bound: a larger value replaces pr_maxValue, and a smaller one
    ''' only replaces it when force is True.
    ''' </summary>
    Public Sub SetMax(ByVal maxValue As Single, ByVal force As Boolean)
        If maxValue > Me.pr_maxValue Or force Then
            Me.pr_maxValue = maxValue
        End If
    End Sub
    ''' <summary>
    ''' Resizes pr_colors to the length of colors, trimming the tail or padding with Black, then
    ''' copies the colours one by one, so the list object is reused. For example, 5 stored and 3
    ''' passed removes entries 3 and 4 and then overwrites 0 to 2. A null or empty argument sets the
    ''' list to Nothing, so every marker falls back to ForeColor. Any exception is swallowed.
    ''' </summary>
    Public Sub SetMarkerColors(ByVal colors As List(Of Color))
        Try
            If Not colors Is Nothing AndAlso colors.Count > 0 Then
                If Me.pr_colors Is Nothing Then
                    Me.pr_colors = New List(Of Color)
                End If
                Dim ValuesToDelete As Integer
                Dim NewCount As Integer
                ' The surplus is cut from the end, so NewCount ends up equal to colors.Count.
                If Me.pr_colors.Count > colors.Count Then
                    ValuesToDelete = Me.pr_colors.Count - colors.Count
                    NewCount = Me.pr_colors.Count - ValuesToDelete
                    Me.pr_colors.RemoveRange(NewCount, ValuesToDelete)
                ElseIf Me.pr_colors.Count < colors.Count Then
                    Dim NewValuesCount As Integer = colors.Count - Me.pr_colors.Count
                    For i As Integer = 0 To NewValuesCount - 1
                        Me.pr_colors.Add(Color.Black)
                    Next
                End If

                For i As Integer = 0 To Me.pr_colors.Count - 1
                    Me.pr_colors(i) = colors(i)
                Next
            Else
                Me.pr_colors = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Ignored when a main address is configured, because Aktualisieren then owns pr_values(0).
    ''' Otherwise it resizes pr_values to the new count as SetMarkerColors does, copies each Single
    ''' into the Double list, and widens the range to include every value. A null or empty list
    ''' clears the markers, but still flags new data so that the next Aktualisieren repaints.
    ''' </summary>
    Public Sub SetCurrentValues(ByVal values As List(Of Single))
        Try
            If Me.PVADResse.BitAnzahl = 0 Then
                If Not values Is Nothing AndAlso values.Count > 0 Then
                    If Me.pr_values Is Nothing Then
                        Me.pr_values = New List(Of Double)
                    End If
                    Dim ValuesToDelete As Integer
                    Dim NewCount As Integer
                    If Me.pr_values.Count > values.Count Then
                        ValuesToDelete = Me.pr_values.Count - values.Count
                        NewCount = Me.pr_values.Count - ValuesToDelete
                        Me.pr_values.RemoveRange(NewCount, ValuesToDelete)
                    ElseIf Me.pr_values.Count < values.Count Then
                        Dim NewValuesCount As Integer = values.Count - Me.pr_values.Count
                        For i As Integer = 0 To NewValuesCount - 1
                            Me.pr_values.Add(0)
                        Next
                    End If

                    ' The loop only widens pr_minValue and pr_maxValue and never narrows them. For
                    ' example, a range of 0 to 100 and values {-5, 50} give a range of -5 to 100,
                    ' which stays until SetMin or SetMax is called with force.
                    For i As Integer = 0 To Me.pr_values.Count - 1
                        Me.pr_values(i) = values(i)
                        If values(i) > Me.pr_maxValue Then
                            Me.pr_maxValue = values(i)
                        End If
                        If values(i) < Me.pr_minValue Then
                            Me.pr_minValue = values(i)
                        End If
                    Next
                    ' Aktualisieren picks this flag up and invalidates only when a marker display
                    ' is selected or the control is in X axis mode.
                    Me.pr_newValuesFromDBReport = True
                Else
                    Me.pr_values = Nothing
                    Me.pr_newValuesFromDBReport = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Works only when no main address is configured. It stores the label axis geometry and zoom
    ''' state, switches the control into X axis mode once, and sizes pr_stringValues to the label
    ''' count before copying the labels. An empty or null array drops the labels, so drawXAxis draws
    ''' nothing, but the control stays in X axis mode.
    ''' </summary>
    Public Sub SetXValues(ByVal values() As String, ByVal axisOffset As Integer, ByVal axisWidth As Integer, ByVal maxValuesVisible As Integer, ByVal reverse As Boolean, ByVal zoomed As Boolean, ByVal dateRangeSelected As Boolean, ByVal gridWidth As Integer, ByVal labelingStepping As Integer)
        Try
            If Me.PVADResse.BitAnzahl = 0 Then
                If Not values Is Nothing AndAlso values.Length > 0 Then
                    Me.pr_valuesVisible = maxValuesVisible
                    Me.pr_xAxisWidth = axisWidth
                    Me.pr_xAxisOffset = axisOffset
                    Me.pr_xAxisReverse = reverse
                    Me.pr_zoomed = zoomed
                    Me.pr_dateRangeSelected = dateRangeSelected
                    Me.pr_gridWidth = gridWidth
                    Me.pr_labelingStepping = labelingStepping
                    ' The switch happens only on the first call, so pr_axisModeChanged forces a
                    ' single background rebuild without the baked-in Y axis.
                    If Me.pr_xAxisMode = False Then
                        Me.pr_xAxisMode = True
                        Me.pr_axisModeChanged = True
                    End If
                    If Me.pr_stringValues Is Nothing Then
                        Me.pr_stringValues = New List(Of String)
                    End If
                    Dim ValuesToDelete As Integer
                    Dim NewCount As Integer
                    If Me.pr_stringValues.Count > values.Length Then
                        ValuesToDelete = Me.pr_stringValues.Count - values.Length
                        NewCount = Me.pr_stringValues.Count - ValuesToDelete
                        ' Surplus entries are set to Nothing before the range is removed; the
                        ' count then equals values.Length.
                        For i As Integer = NewCount To NewCount + ValuesToDelete - 1
                            Me.pr_stringValues(i) = Nothing
                        Next
                        Me.pr_stringValues.RemoveRange(NewCount, ValuesToDelete)
                    ElseIf Me.pr_stringValues.Count < values.Length Then
                        Dim NewValuesCount As Integer = values.Length - Me.pr_stringValues.Count
                        For i As Integer = 0 To NewValuesCount - 1
                            Me.pr_stringValues.Add(String.Empty)
                        Next
                    End If

                    For i As Integer = 0 To values.Length - 1
                        ' CType turns the string into a Char array, and New String builds a
                        ' separate string from those characters for the list.
                        Me.pr_stringValues(i) = New String(CType(values(i), Char()))
                    Next
                    Me.pr_newValuesFromDBReport = True
                Else
                    Me.pr_stringValues = Nothing
                    Me.pr_newValuesFromDBReport = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The colour is kept only in pr_backcolor, which OnPaint uses for the area between the limits
    ''' and for a plain fill; it is not passed to the base control. No change flag is set, so the
    ''' cached background shows a new colour at its next rebuild.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return Me.pr_backcolor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Value = Me.pr_backcolor Then
                Me.pr_backcolor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fill colour of the band below the lower limit, and the start colour of its gradient when
    ''' GradientFill is on; the constructor sets red.
    ''' </summary>
    Public Property Color1() As System.Drawing.Color
        Get
            Return Me.pr_col1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Value = Me.pr_col1 Then
                Me.pr_col1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fill colour of the band above the upper limit; the constructor sets yellow.
    ''' </summary>
    Public Property Color2() As System.Drawing.Color
        Get
            Return Me.pr_col2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Value = Me.pr_col2 Then
                Me.pr_col2 = Value

            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, the bands are drawn with Gradient between the limit colour and the background
    ''' colour instead of solid fills.
    ''' </summary>
    Public Property GradientFill() As Boolean
        Get
            Return Me.pr_GradientFill
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = Me.pr_GradientFill Then
                Me.pr_GradientFill = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Places the caption along the axis: at the start, the centre or the end of the side opposite
    ''' the ticks.
    ''' </summary>
    Public Property TextAlignment() As SkalaTextAlign
        Get
            Return Me.pr_textAlign
        End Get
        Set(ByVal Value As SkalaTextAlign)
            If Not Value = Me.pr_textAlign Then
                Me.pr_textAlign = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Left and Right give a vertical scale with the maximum at the top; Top and Bottom give a
    ''' horizontal scale with the minimum at the left. The value also decides which edge carries the
    ''' ticks and markers.
    ''' </summary>
    Public Property SkalaPosition() As SkalaPosition
        Get
            Return Me.pr_position
        End Get
        Set(ByVal Value As SkalaPosition)
            If Not Value = Me.pr_position Then
                Me.pr_position = Value
            End If
        End Set
    End Property

    Public Property CurrentValueDisplay() As LineWriterBehaviour
        Get
            Return Me.pr_currentValueDisplay
        End Get
        Set(ByVal Value As LineWriterBehaviour)
            If Not Value = Me.pr_currentValueDisplay Then
                Me.pr_currentValueDisplay = Value
            End If
        End Set
    End Property

    Public Property TextNr() As Integer
        Get
            Return Me.pr_textNr
        End Get
        Set(ByVal Value As Integer)
            Me.pr_textNr = Value
        End Set
    End Property

    ''' <summary>
    ''' In 3D mode every drawing is inset by 2 pixels and Draw3DBorder frames the frame.
    ''' </summary>
    Public Property Mode3D() As Boolean
        Get
            Return Me.pr_mode3D
        End Get
        Set(ByVal Value As Boolean)
            Me.pr_mode3D = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a Bitmap or an AlphaImaging.IImage; OnPaint ignores any other type. Dispose only
    ''' drops the reference and does not dispose the object.
    ''' </summary>
    Public Property BackGroundSymbol() As Object
        Get
            Return pr_backgroundsymbol
        End Get
        Set(ByVal Value As Object)
            pr_backgroundsymbol = Value
        End Set
    End Property
    ''' <summary>
    ''' Symbol drawn at each current value, as a Bitmap or an AlphaImaging.IImage; when it is
    ''' Nothing, a filled 20-pixel triangle is drawn instead.
    ''' </summary>
    Public Property CurrentValueSymbol() As Object
        Get
            Return pr_currentValueSymbol
        End Get
        Set(ByVal Value As Object)
            pr_currentValueSymbol = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored array itself, so changes made by a caller reach getFont
    ''' directly.
    ''' </summary>
    Public Property Schriftarten() As String()
        Get
            Return pr_Schriftarten
        End Get
        Set(ByVal Value As String())
            pr_Schriftarten = Value
        End Set
    End Property
    Public Property Schriftgrößen() As Integer()
        Get
            Return pr_Schriftgrößen
        End Get
        Set(ByVal Value As Integer())
            pr_Schriftgrößen = Value
        End Set
    End Property
    Public Property Textparameter() As Integer()
        Get
            Return pr_TextParameter
        End Get
        Set(ByVal Value As Integer())
            pr_TextParameter = Value
        End Set
    End Property

    ''' <summary>
    ''' Default size is 50 by 200 with the ticks on the right, so a new scale is vertical.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Feldname = String.Empty
        LayerNR = 0
        Width = 50
        Height = 200

        ForeColor = Color.Black

        pr_col1 = Color.FromArgb(255, 0, 0)
        pr_col2 = Color.FromArgb(255, 255, 0)
        pr_mode3D = False
        pr_position = SkalaPosition.Right
        pr_textAlign = SkalaTextAlign.LeftTop
        pr_currentValueDisplay = LineWriterBehaviour.None
        pr_textNr = 0
    End Sub

    ''' <summary>
    ''' Errors during cleanup are swallowed so that MyBase.Dispose always runs. Fonts and bitmaps
    ''' are disposed, while the two symbol objects are only dereferenced.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            DeleteRegion(Me, RGN)
            If Not pr_tmpBMP Is Nothing Then
                pr_tmpBMP.Dispose()
                pr_tmpBMP = Nothing
            End If

            If Not pr_tmpBMP Is Nothing Then
                pr_tmpBMP.Dispose()
                pr_tmpBMP = Nothing
            End If

            If Not pr_backgroundBMP Is Nothing Then
                pr_backgroundBMP.Dispose()
                pr_backgroundBMP = Nothing
            End If
            If Not pr_currentFont Is Nothing Then
                pr_currentFont.Dispose()
                pr_currentFont = Nothing
            End If
            pr_backgroundsymbol = Nothing
            pr_currentValueSymbol = Nothing


        Catch
        End Try
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Rebuilds pr_currentFont only when the language changed or no font exists yet. With more than
    ''' three FieldFontEx entries, the font comes from the FieldFontEx entry for the language, and
    ''' the index is clamped to the last entry. Otherwise it comes from the three fallback arrays,
    ''' and the index is clamped to 2. Both clamps change pr_lastLanguage itself.
    ''' </summary>
    Private Sub getFont()
        Try
            If Projekt.AktuelleSprache <> Me.pr_lastLanguage OrElse pr_currentFont Is Nothing Then
                Me.pr_lastLanguage = Projekt.AktuelleSprache
                Dim fontName As String = String.Empty
                Dim fontSize As Integer = 0
                Dim fontParameter As Integer = 0
                Dim fs As FontStyle
                If Not FieldFontEx Is Nothing AndAlso FieldFontEx.Length > 3 Then
                    If pr_lastLanguage >= FieldFontEx.Length Then pr_lastLanguage = FieldFontEx.Length - 1
                    Dim Nr As Integer = FieldFontEx(pr_lastLanguage).FontNR
                    fontName = glbFieldFontList.Item(Nr).ToString
                    fontSize = FieldFontEx(pr_lastLanguage).Fontsize
                    fontParameter = FieldFontEx(pr_lastLanguage).FontParameter
                Else
                    If pr_lastLanguage > 2 Then pr_lastLanguage = 2
                    fontName = Me.Schriftarten(pr_lastLanguage)
                    fontSize = Me.Schriftgrößen(pr_lastLanguage)
                    fontParameter = Me.Textparameter(pr_lastLanguage)
                End If
                ' Style bits: 1 is bold, 2 italic, 4 strikeout and 8 underline. For example, a
                ' parameter of 5 gives Bold Or Strikeout, and 0 leaves Regular.
                If (fontParameter And 1) <> 0 Then
                    fs = FontStyle.Bold
                End If
                If (fontParameter And 2) <> 0 Then
                    fs = fs Or FontStyle.Italic
                End If
                If (fontParameter And 4) <> 0 Then
                    fs = fs Or FontStyle.Strikeout
                End If
                If (fontParameter And 8) <> 0 Then
                    fs = fs Or FontStyle.Underline
                End If
                ' The old font is disposed before the new one replaces it; if creating the new
                ' font throws, the exception is swallowed.
                If Not pr_currentFont Is Nothing Then
                    pr_currentFont.Dispose()
                End If
                pr_currentFont = New Drawing.Font(fontName, fontSize, fs)
                fontName = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Left empty so that the background is not erased before OnPaint copies a complete frame,
    ''' which avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
    End Sub
    ''' <summary>
    ''' Builds the frame in pr_tmpBMP in this order: the cached background (rebuilt only if needed),
    ''' the X axis or the value markers, the 3D border, the status and invalid overlays, and finally
    ''' one copy to the screen. Any exception skips the screen copy, so the previous image stays.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)

        ' No drawing at all while ModGlobal.Clear_Active is set or m_Aktualisieren is False; with
        ' an empty OnPaintBackground, the old pixels remain.
        If ModGlobal.Clear_Active Then
            Exit Sub
        End If

        If Not m_Aktualisieren Then
            Exit Sub
        End If
        Dim tmpGrfx As Graphics = Nothing
        Dim bg As Graphics = Nothing
        Try
            If Projekt.AktuelleSprache <> Me.pr_lastLanguage OrElse pr_currentFont Is Nothing Then
                getFont()
            End If
            Dim changed As Boolean = False

            ' Static locals in an instance method keep their values between calls for this
            ' instance. They start at the first-paint location, and any later move forces a
            ' background rebuild because the background image is sampled at Left and Top.
            Static lastLeft As Integer = Me.Left
            Static lastTop As Integer = Me.Top
            If Not lastLeft = Me.Left Then
                lastLeft = Me.Left
                changed = True
            End If
            If Not lastTop = Me.Top Then
                lastTop = Me.Top
                changed = True
            End If

            ' The frame bitmap is discarded when its size differs from ClientSize, which also
            ' forces the background to be rebuilt.
            If Not pr_tmpBMP Is Nothing Then
                If Not (pr_tmpBMP.Width = ClientSize.Width) Or Not (pr_tmpBMP.Height = ClientSize.Height) Then
                    changed = True
                    pr_tmpBMP.Dispose()
                    pr_tmpBMP = Nothing
                End If
            End If

            If pr_tmpBMP Is Nothing Then
                ' Format32bppRgb has no alpha channel, so every pixel the later drawing leaves
                ' untouched stays opaque.
                pr_tmpBMP = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            End If
            tmpGrfx = Graphics.FromImage(pr_tmpBMP)

            If Not pr_backgroundBMP Is Nothing Then
                If Not (pr_backgroundBMP.Width = ClientSize.Width) Or Not (pr_backgroundBMP.Height = ClientSize.Height) Then
                    changed = True
                End If
            End If

            ' Flags are cleared before drawing, so a change that Aktualisieren reports during a
            ' failed rebuild is not kept.
            If pr_backgroundBMP Is Nothing OrElse pr_GWChanged OrElse pr_minMaxChanged OrElse pr_axisModeChanged OrElse changed Then
                pr_GWChanged = False
                pr_minMaxChanged = False
                pr_axisModeChanged = False
                If Not pr_backgroundBMP Is Nothing Then
                    pr_backgroundBMP.Dispose()
                End If
                pr_backgroundBMP = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
                bg = Graphics.FromImage(pr_backgroundBMP)
                If Not Hintergrundbild Is Nothing Then
                    ' Copies the region of Hintergrundbild that lies at the control's Left and Top
                    ' into the client rectangle.
                    bg.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
                End If
                If Not pr_backgroundsymbol Is Nothing Then
                    ' In 3D mode the background symbol is inset by 2 pixels so that it stays
                    ' inside the border.
                    Dim d As Integer = 0
                    If pr_mode3D = True Then
                        d = 2
                    End If
                    Select Case True
                        Case TypeOf (pr_backgroundsymbol) Is Bitmap
                            Dim attr As New Imaging.ImageAttributes()
                            Dim bm As Bitmap = CType(pr_backgroundsymbol, Bitmap)
                            bg.DrawImage(bm, New System.Drawing.Rectangle(d, d, Me.Width - (2 * d), Me.Height - (2 * d)), 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, attr)
                            bm = Nothing
                        Case TypeOf (pr_backgroundsymbol) Is AlphaImaging.IImage
                            Dim iImg As AlphaImaging.IImage
                            ' GetHdc locks the Graphics object for GDI+ drawing until ReleaseHdc,
                            ' so the release must come before any further bg call.
                            Dim hdc As IntPtr = bg.GetHdc()
                            Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(d, d, Me.Width - d, Me.Height - d)
                            iImg = CType(pr_backgroundsymbol, AlphaImaging.IImage)
                            iImg.Draw(hdc, rect, Nothing)
                            bg.ReleaseHdc(hdc)
                            iImg = Nothing
                    End Select

                End If

                ' A transparent scale skips every fill and keeps only the background image, the
                ' background symbol and the axis.
                If Not Me.Transparent Then
                    Dim areaLeft As Integer = 0
                    Dim areaTop As Integer = 0
                    Dim areaWidth As Integer = Me.Width
                    Dim areaHeight As Integer = Me.Height
                    If pr_mode3D Then
                        areaLeft = 2
                        areaTop = 2
                        areaWidth -= 4
                        areaHeight -= 4
                    End If
                    ' Bands need both limit addresses and a lower limit not above the upper one.
                    ' grenzeteilt means the lower limit lies above the minimum, so a lower band
                    ' exists; grenzeteiltUnten means the upper limit lies below the maximum, so an
                    ' upper band exists.
                    Dim hasGW As Boolean = (Me.pr_MinGWAdresse.BitAnzahl > 0 AndAlso Me.pr_MaxGWAdresse.BitAnzahl > 0)
                    Dim validGW As Boolean = (Me.pr_minGrenz <= Me.pr_maxGrenz)
                    Dim grenzeteilt As Boolean = Me.pr_minGrenz > Me.pr_minValue
                    Dim grenzeteiltUnten As Boolean = Me.pr_maxGrenz < Me.pr_maxValue
                    If hasGW AndAlso validGW Then
                        Dim length As Single
                        ' All three branches compute the span from minimum to maximum. For
                        ' example, -20 and 80 fall into the mixed-sign branch, giving 20 + 80 =
                        ' 100; a bound of exactly 0 also falls there.
                        If pr_minValue > 0 AndAlso pr_maxValue > 0 Then
                            length = Math.Max(pr_minValue, pr_maxValue) - Math.Min(pr_minValue, pr_maxValue)
                        ElseIf pr_minValue < 0 AndAlso pr_maxValue < 0 Then
                            length = Math.Abs(Math.Min(pr_minValue, pr_maxValue) - Math.Max(pr_minValue, pr_maxValue))
                        Else
                            length = Math.Abs(pr_minValue) + Math.Abs(pr_maxValue)
                        End If

                        If length <> 0 Then

                            Dim brushRange1 As New SolidBrush(pr_col1)
                            Dim brushBackground As New SolidBrush(pr_backcolor)
                            Dim brushRange2 As New SolidBrush(pr_col2)
                            Dim y1 As Integer
                            Dim y2 As Integer
                            Select Case pr_position

                                Case SkalaPosition.Right, SkalaPosition.Left
                                    ' Pixel rows of the limits, counted from the top because the
                                    ' maximum is drawn at the top. With range 0 to 100, limits 20
                                    ' and 80 and Height 200: y1 = 20/100*200 = 40 and y2 =
                                    ' 80/100*200 = 160. So the lower band covers 160 to 200, the
                                    ' upper band 0 to 40, and the background 41 to 159.
                                    y1 = CInt((pr_maxValue - pr_maxGrenz) / length * Me.Height)
                                    y2 = CInt((pr_maxValue - pr_minGrenz) / length * Me.Height)
                                    ' When both limits map to the same row, y1 moves up one pixel
                                    ' so the bands do not overlap.
                                    If y1 = y2 Then y1 -= 1
                                    If pr_GradientFill Then
                                        If grenzeteilt Then
                                            Gradient(bg, areaLeft, y2, areaWidth, areaHeight - y2, pr_col1, pr_backcolor, 0)
                                        Else
                                            ' Without a lower band, y2 moves to the bottom so the
                                            ' background area reaches the edge.
                                            y2 = areaHeight
                                        End If
                                        If grenzeteiltUnten Then
                                            Gradient(bg, areaLeft, areaTop, areaWidth, y1, pr_backcolor, pr_col2, 0)
                                        Else
                                            y1 = areaTop
                                        End If
                                        ' The background fills only the rows strictly between the
                                        ' two band edges, so diff is y2 - y1 - 1; with 40 and 160
                                        ' it is 119 rows starting at 41.
                                        Dim diff As Integer = y2 - y1 - 1
                                        If diff >= 1 Then
                                            bg.FillRectangle(brushBackground, areaLeft, y1 + 1, areaWidth, diff)
                                        End If

                                    Else
                                        If grenzeteilt Then
                                            bg.FillRectangle(brushRange1, areaLeft, y2, areaWidth, areaHeight - y2)
                                        Else
                                            y2 = areaHeight
                                        End If
                                        If grenzeteiltUnten Then
                                            bg.FillRectangle(brushRange2, areaLeft, areaTop, areaWidth, y1 + 1)
                                        Else
                                            y1 = areaTop
                                        End If
                                        Dim diff As Integer = y2 - y1 - 1
                                        If diff >= 1 Then
                                            bg.FillRectangle(brushBackground, areaLeft, y1 + 1, areaWidth, diff)
                                        End If

                                    End If
                                Case SkalaPosition.Bottom, SkalaPosition.Top
                                    Dim x1 As Integer
                                    Dim x2 As Integer
                                    ' Horizontal scales place the minimum at the left, so the
                                    ' positions are measured back from the right edge. With the
                                    ' same numbers and Width 200: x1 = 200 - 40 = 160 and x2 = 200
                                    ' - 160 = 40. The lower band then runs up to 40, the upper
                                    ' band from 160, and the background fills 41 to 159.
                                    x1 = Me.Width - CInt((pr_maxValue - pr_maxGrenz) / length * Me.Width)
                                    x2 = Me.Width - CInt((pr_maxValue - pr_minGrenz) / length * Me.Width)
                                    If x1 = x2 Then x2 -= 1
                                    If pr_GradientFill Then
                                        If grenzeteilt Then
                                            Gradient(bg, areaLeft, areaTop, x2, areaHeight, pr_backcolor, pr_col1, 1)
                                        Else
                                            x2 = areaLeft
                                        End If
                                        If grenzeteiltUnten Then
                                            Gradient(bg, x1, areaTop, areaWidth - x1, areaHeight, pr_col2, pr_backcolor, 1)
                                        Else
                                            x1 = areaWidth
                                        End If
                                        Dim diff As Integer = x1 - x2 - 1
                                        If diff >= 1 Then
                                            bg.FillRectangle(brushBackground, x2 + 1, areaTop, diff, areaHeight)
                                        End If

                                    Else
                                        If grenzeteilt Then
                                            bg.FillRectangle(brushRange1, areaLeft, areaTop, x2 + 1, areaHeight)
                                        Else
                                            x2 = areaLeft
                                        End If
                                        If grenzeteiltUnten Then
                                            bg.FillRectangle(brushRange2, x1, areaTop, areaWidth - x1, areaHeight)
                                        Else
                                            x1 = areaWidth
                                        End If
                                        Dim diff As Integer = x1 - x2 - 1
                                        If diff >= 1 Then
                                            bg.FillRectangle(brushBackground, x2 + 1, areaTop, diff, areaHeight)
                                        End If

                                    End If
                            End Select
                            brushRange1.Dispose()
                            brushBackground.Dispose()
                            brushRange2.Dispose()
                            brushRange1 = Nothing
                            brushBackground = Nothing
                            brushRange2 = Nothing
                        Else
                            ' A zero span leaves one uniform fill: Color1 if the minimum equals
                            ' the lower limit, Color2 if it equals the upper limit, and the
                            ' background colour otherwise.
                            Dim brushRange1 As SolidBrush
                            If pr_minValue = pr_minGrenz Then
                                brushRange1 = New SolidBrush(pr_col1)
                            ElseIf pr_minValue = pr_maxGrenz Then
                                brushRange1 = New SolidBrush(pr_col2)
                            Else
                                brushRange1 = New SolidBrush(pr_backcolor)
                            End If
                            bg.FillRectangle(brushRange1, areaLeft, areaTop, areaWidth, areaHeight)
                            brushRange1.Dispose()
                            brushRange1 = Nothing
                        End If

                    Else
                        Dim brushBackground As New SolidBrush(pr_backcolor)
                        bg.FillRectangle(brushBackground, areaLeft, areaTop, areaWidth, areaHeight)
                        brushBackground.Dispose()
                        brushBackground = Nothing

                    End If
                End If

                ' In numeric mode the Y axis is baked into the cached background; a ForeColor with
                ' alpha 0 suppresses it.
                If Not pr_xAxisMode Then
                    If Me.ForeColor.A > 0 Then
                        drawYAxis(bg)
                    End If
                End If
                bg.Dispose()
                bg = Nothing
                ' Both branches copy the cached background into the frame; only the first one
                ' rebuilt it.
                tmpGrfx.DrawImage(pr_backgroundBMP, 0, 0)
            Else
                tmpGrfx.DrawImage(pr_backgroundBMP, 0, 0)
            End If
            ' The X axis is drawn onto the frame on every paint rather than cached, because its
            ' labels and offsets change with SetXValues, which sets no change flag.
            If pr_xAxisMode Then
                If Me.ForeColor.A > 0 Then
                    drawXAxis(tmpGrfx)
                End If

            Else
                Dim mode3DOffset As Integer = 0
                If pr_mode3D Then
                    mode3DOffset = 2
                End If
                ' Fixed 8-pixel gap from the scale edge, the same as the long tick length in
                ' drawYAxis, so markers start beyond the ticks.
                Dim fontHeight As Integer = 8
                Dim length As Single
                ' The span stays 0 when the minimum equals the maximum; each marker then uses a
                ' fraction of 1, which puts it at the bottom of a vertical scale or the right end
                ' of a horizontal one.
                If Me.pr_minValue <> Me.pr_maxValue Then
                    If pr_minValue > 0 AndAlso pr_maxValue > 0 Then
                        length = Math.Max(pr_minValue, pr_maxValue) - Math.Min(pr_minValue, pr_maxValue)
                    ElseIf pr_minValue < 0 AndAlso pr_maxValue < 0 Then
                        length = Math.Abs(Math.Min(pr_minValue, pr_maxValue) - Math.Max(pr_minValue, pr_maxValue))
                    Else
                        length = Math.Abs(pr_minValue) + Math.Abs(pr_maxValue)
                    End If
                End If

                If pr_currentValueDisplay <> LineWriterBehaviour.None Then
                    If Not pr_values Is Nothing AndAlso pr_values.Count > 0 Then
                        ' Each value gets its own brush in its pr_colors colour, or in ForeColor
                        ' when no colour exists at that index.
                        For i As Integer = 0 To pr_values.Count - 1
                            Dim value As Single = pr_values(i)
                            Dim symbolWidth As Integer = 20
                            Dim symbolHeight As Integer = 20


                            Dim b As SolidBrush
                            If Not pr_colors Is Nothing AndAlso pr_colors.Count > i Then
                                b = New SolidBrush(pr_colors(i))
                            Else
                                b = New SolidBrush(ForeColor)
                            End If

                            Select Case pr_position
                                Case SkalaPosition.Left
                                    ' Converts the value to a pixel row from the top. With range 0
                                    ' to 100, Height 200 and value 25: (100 - 25) / 100 * 200 =
                                    ' 150.
                                    Dim valuePosDiff As Single = Me.pr_maxValue - value
                                    Dim valuePosPercent As Single
                                    If length > 0 Then
                                        valuePosPercent = valuePosDiff / length
                                    Else
                                        valuePosPercent = 1
                                    End If
                                    ' In this branch x holds the pixel row and ys the column; ys
                                    ' moves right after each part, so the number follows the
                                    ' symbol.
                                    Dim ys As Integer = mode3DOffset + fontHeight
                                    Dim x As Integer
                                    Try
                                        ' CInt throws for NaN or results outside the Integer
                                        ' range; the marker is then placed at row 0.
                                        x = CInt(valuePosPercent * Me.Height)
                                    Catch ex As Exception
                                        x = 0
                                    End Try
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.Symbol OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        If Not Me.pr_currentValueSymbol Is Nothing Then
                                            Select Case True
                                                Case TypeOf (Me.pr_currentValueSymbol) Is Bitmap
                                                    Dim attr As New Imaging.ImageAttributes()
                                                    Dim symbolBmp As Bitmap = CType(Me.pr_currentValueSymbol, Bitmap)
                                                    ' The bitmap is centred vertically on the value row
                                                    ' and starts at the current column.
                                                    tmpGrfx.DrawImage(symbolBmp, New System.Drawing.Rectangle(ys, x - symbolBmp.Height \ 2, symbolBmp.Width, symbolBmp.Height), 0, 0, symbolBmp.Width, symbolBmp.Height, GraphicsUnit.Pixel, attr)
                                                    ys += symbolBmp.Width
                                                    symbolBmp = Nothing
                                                Case TypeOf (Me.pr_currentValueSymbol) Is AlphaImaging.IImage
                                                    Dim iImg As AlphaImaging.IImage
                                                    ' An exception from Draw is caught inside, so
                                                    ' ReleaseHdc still runs and the Graphics object is
                                                    ' unlocked.
                                                    Dim hdc As IntPtr = tmpGrfx.GetHdc()
                                                    iImg = CType(Me.pr_currentValueSymbol, AlphaImaging.IImage)
                                                    Dim IInfo As New AlphaImaging.ImageInfo
                                                    iImg.GetImageInfo(IInfo)
                                                    Dim symLeft As Integer = ys
                                                    Dim symTop As Integer = x - IInfo.Height \ 2
                                                    Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(symLeft, symTop, symLeft + IInfo.Width - 1, symTop + IInfo.Height - 1)
                                                    Try
                                                        iImg.Draw(hdc, rect, Nothing)
                                                    Catch ex As Exception
                                                    End Try
                                                    tmpGrfx.ReleaseHdc(hdc)
                                                    ys += IInfo.Width
                                                    iImg = Nothing
                                                    IInfo = Nothing
                                            End Select
                                        Else
                                            ' Default marker: a triangle whose tip sits on the
                                            ' value row at the column nearest the left-edge ticks,
                                            ' with a 20-pixel base to the right.
                                            Dim p1 As New System.Drawing.Point(ys + symbolWidth, x - symbolHeight \ 2)
                                            Dim p2 As New System.Drawing.Point(ys, x)
                                            Dim p3 As New System.Drawing.Point(ys + symbolWidth, x + symbolHeight \ 2)
                                            Dim points(2) As System.Drawing.Point
                                            points(0) = p1
                                            points(1) = p2
                                            points(2) = p3
                                            Try
                                                tmpGrfx.FillPolygon(b, points)
                                            Catch
                                            End Try
                                            points = Nothing
                                            p1 = Nothing
                                            p2 = Nothing
                                            p3 = Nothing
                                            ys += symbolWidth
                                        End If
                                    End If
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.NumericValue OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        ' The value uses default ToString formatting, so its text
                                        ' follows the current culture.
                                        Dim valueText As String = value.ToString()
                                        Dim fontHeight2 As SizeF = tmpGrfx.MeasureString(valueText, pr_currentFont)
                                        ' The text is centred vertically on the value row; \ turns
                                        ' half the measured height into an integer.
                                        tmpGrfx.DrawString(valueText, pr_currentFont, b, ys, CInt(x - fontHeight2.Height \ 2))
                                        fontHeight2 = Nothing
                                        valueText = Nothing
                                    End If

                                Case SkalaPosition.Right
                                    Dim valuePosDiff As Single = Me.pr_maxValue - value
                                    Dim valuePosPercent As Single
                                    If length > 0 Then
                                        valuePosPercent = valuePosDiff / length
                                    Else
                                        valuePosPercent = 1
                                    End If
                                    ' For a right-hand scale, ys starts 8 pixels inside the right
                                    ' edge and moves left, so the symbol lies to the left of the
                                    ' ticks and the number to the left of the symbol.
                                    Dim ys As Integer = Me.Width - mode3DOffset - fontHeight
                                    Dim x As Integer = CInt(valuePosPercent * Me.Height)
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.Symbol OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        If Not Me.pr_currentValueSymbol Is Nothing Then
                                            Select Case True
                                                Case TypeOf (Me.pr_currentValueSymbol) Is Bitmap
                                                    Dim attr As New Imaging.ImageAttributes()
                                                    Dim symbolBmp As Bitmap = CType(Me.pr_currentValueSymbol, Bitmap)
                                                    tmpGrfx.DrawImage(symbolBmp, New System.Drawing.Rectangle(ys - symbolBmp.Width, x - symbolBmp.Height \ 2, symbolBmp.Width, symbolBmp.Height), 0, 0, symbolBmp.Width, symbolBmp.Height, GraphicsUnit.Pixel, attr)
                                                    ys -= symbolBmp.Width
                                                    symbolBmp = Nothing
                                                Case TypeOf (Me.pr_currentValueSymbol) Is AlphaImaging.IImage
                                                    Dim iImg As AlphaImaging.IImage
                                                    Dim hdc As IntPtr = tmpGrfx.GetHdc()
                                                    iImg = CType(Me.pr_currentValueSymbol, AlphaImaging.IImage)
                                                    Dim IInfo As New AlphaImaging.ImageInfo
                                                    iImg.GetImageInfo(IInfo)
                                                    Dim symLeft As Integer = ys - IInfo.Width
                                                    Dim symTop As Integer = x - IInfo.Height \ 2
                                                    Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(symLeft, symTop, symLeft + IInfo.Width - 1, symTop + IInfo.Height - 1)
                                                    Try
                                                        iImg.Draw(hdc, rect, Nothing)
                                                    Catch ex As Exception
                                                    End Try
                                                    tmpGrfx.ReleaseHdc(hdc)
                                                    ys -= IInfo.Width
                                                    iImg = Nothing
                                                    IInfo = Nothing
                                            End Select
                                        Else
                                            ' Triangle whose tip points right toward the ticks,
                                            ' with its base 20 pixels to the left.
                                            Dim p1 As New System.Drawing.Point(ys - symbolWidth, x - symbolHeight \ 2)
                                            Dim p2 As New System.Drawing.Point(ys, x)
                                            Dim p3 As New System.Drawing.Point(ys - symbolWidth, x + symbolHeight \ 2)
                                            Dim points(2) As System.Drawing.Point
                                            points(0) = p1
                                            points(1) = p2
                                            points(2) = p3
                                            tmpGrfx.FillPolygon(b, points)
                                            points = Nothing
                                            p1 = Nothing
                                            p2 = Nothing
                                            p3 = Nothing
                                            ys -= symbolWidth
                                        End If
                                    End If
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.NumericValue OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        Dim valueText As String = value.ToString()
                                        Dim fontHeight2 As SizeF = tmpGrfx.MeasureString(valueText, pr_currentFont)
                                        ' Moving ys left by the text width first makes the number
                                        ' end where the symbol begins.
                                        ys -= fontHeight2.Width
                                        tmpGrfx.DrawString(valueText, pr_currentFont, b, ys, CInt(x - fontHeight2.Height \ 2))
                                        fontHeight2 = Nothing
                                        valueText = Nothing
                                    End If
                                Case SkalaPosition.Top
                                    ' Horizontal scales measure from the minimum at the left. With
                                    ' range 0 to 100, Width 200 and value 25: 25 / 100 * 200 = 50.
                                    Dim valuePosDiff As Single = value - pr_minValue
                                    Dim valuePosPercent As Single
                                    If length > 0 Then
                                        valuePosPercent = valuePosDiff / length
                                    Else
                                        valuePosPercent = 1
                                    End If
                                    Dim xs As Integer = CInt(valuePosPercent * Me.Width)
                                    ' y starts 8 pixels below the top edge and grows downward as
                                    ' parts are added.
                                    Dim y As Integer = mode3DOffset + fontHeight
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.Symbol OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        If Not Me.pr_currentValueSymbol Is Nothing Then
                                            Select Case True
                                                Case TypeOf (Me.pr_currentValueSymbol) Is Bitmap
                                                    Dim attr As New Imaging.ImageAttributes()
                                                    Dim symbolBmp As Bitmap = CType(Me.pr_currentValueSymbol, Bitmap)
                                                    tmpGrfx.DrawImage(symbolBmp, New System.Drawing.Rectangle(xs - symbolBmp.Width \ 2, y, symbolBmp.Width, symbolBmp.Height), 0, 0, symbolBmp.Width, symbolBmp.Height, GraphicsUnit.Pixel, attr)
                                                    y += symbolBmp.Height

                                                    symbolBmp = Nothing
                                                Case TypeOf (Me.pr_currentValueSymbol) Is AlphaImaging.IImage
                                                    Dim iImg As AlphaImaging.IImage
                                                    Dim hdc As IntPtr = tmpGrfx.GetHdc()
                                                    iImg = CType(Me.pr_currentValueSymbol, AlphaImaging.IImage)
                                                    Dim IInfo As New AlphaImaging.ImageInfo
                                                    iImg.GetImageInfo(IInfo)
                                                    Dim symLeft As Integer = xs - IInfo.Width \ 2
                                                    Dim symTop As Integer = y
                                                    Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(symLeft, symTop, symLeft + IInfo.Width - 1, symTop + IInfo.Height - 1)
                                                    Try
                                                        iImg.Draw(hdc, rect, Nothing)
                                                    Catch ex As Exception
                                                    End Try
                                                    tmpGrfx.ReleaseHdc(hdc)
                                                    y += IInfo.Height
                                                    iImg = Nothing
                                                    IInfo = Nothing
                                            End Select
                                        Else
                                            ' Triangle whose tip points up toward the top ticks,
                                            ' with its base 20 pixels lower.
                                            Dim p1 As New System.Drawing.Point(xs - symbolWidth \ 2, y + symbolHeight)
                                            Dim p2 As New System.Drawing.Point(xs, y)
                                            Dim p3 As New System.Drawing.Point(xs + symbolWidth \ 2, y + symbolHeight)
                                            Dim points(2) As System.Drawing.Point
                                            points(0) = p1
                                            points(1) = p2
                                            points(2) = p3
                                            tmpGrfx.FillPolygon(b, points)
                                            points = Nothing
                                            p1 = Nothing
                                            p2 = Nothing
                                            p3 = Nothing
                                            y += symbolHeight
                                        End If
                                    End If
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.NumericValue OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        Dim valueText As String = value.ToString()
                                        Dim fontHeight2 As SizeF = tmpGrfx.MeasureString(valueText, pr_currentFont)
                                        ' The number is drawn at 90 degrees, so its height runs
                                        ' horizontally and its width vertically. Hence the column
                                        ' shifts by half the text height and the row advances by
                                        ' the text width.
                                        xs -= CInt(fontHeight2.Height \ 2)
                                        y += fontHeight2.Width
                                        If Not pr_colors Is Nothing AndAlso pr_colors.Count > i Then            'HotFix, Ton passt sonst nicht
                                            CFont.DrawTextExt(tmpGrfx, pr_currentFont, valueText, pr_colors(i), 90, xs, y)
                                        Else
                                            CFont.DrawTextExt(tmpGrfx, pr_currentFont, valueText, ForeColor, 90, xs, y)
                                        End If
                                        fontHeight2 = Nothing
                                        valueText = Nothing
                                    End If
                                Case SkalaPosition.Bottom
                                    Dim valuePosDiff As Single = value - pr_minValue
                                    Dim valuePosPercent As Single
                                    If length > 0 Then
                                        valuePosPercent = valuePosDiff / length
                                    Else
                                        valuePosPercent = 1
                                    End If
                                    Dim xs As Integer = CInt(valuePosPercent * Me.Width)
                                    ' y starts 8 pixels above the bottom edge and moves up as
                                    ' parts are added.
                                    Dim y As Integer = Me.Height - mode3DOffset - fontHeight
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.Symbol OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        If Not Me.pr_currentValueSymbol Is Nothing Then
                                            Select Case True
                                                Case TypeOf (Me.pr_currentValueSymbol) Is Bitmap
                                                    Dim attr As New Imaging.ImageAttributes()
                                                    Dim symbolBmp As Bitmap = CType(Me.pr_currentValueSymbol, Bitmap)
                                                    tmpGrfx.DrawImage(symbolBmp, New System.Drawing.Rectangle(xs - symbolBmp.Width \ 2, y - symbolBmp.Height, symbolBmp.Width, symbolBmp.Height), 0, 0, symbolBmp.Width, symbolBmp.Height, GraphicsUnit.Pixel, attr)
                                                    y -= symbolBmp.Height
                                                    symbolBmp = Nothing
                                                Case TypeOf (Me.pr_currentValueSymbol) Is AlphaImaging.IImage
                                                    Dim iImg As AlphaImaging.IImage
                                                    Dim hdc As IntPtr = tmpGrfx.GetHdc()
                                                    iImg = CType(Me.pr_currentValueSymbol, AlphaImaging.IImage)
                                                    Dim IInfo As New AlphaImaging.ImageInfo
                                                    iImg.GetImageInfo(IInfo)
                                                    Dim symLeft As Integer = xs - IInfo.Width \ 2
                                                    Dim symTop As Integer = y - IInfo.Height
                                                    Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(symLeft, symTop, symLeft + IInfo.Width - 1, symTop + IInfo.Height - 1)
                                                    Try
                                                        iImg.Draw(hdc, rect, Nothing)
                                                    Catch ex As Exception
                                                    End Try
                                                    tmpGrfx.ReleaseHdc(hdc)
                                                    y -= IInfo.Height
                                                    iImg = Nothing
                                                    IInfo = Nothing
                                            End Select
                                        Else
                                            ' Triangle whose tip points down toward the bottom
                                            ' ticks, with its base 20 pixels higher.
                                            Dim p1 As New System.Drawing.Point(xs - symbolWidth \ 2, y - symbolHeight)
                                            Dim p2 As New System.Drawing.Point(xs, y)
                                            Dim p3 As New System.Drawing.Point(xs + symbolWidth \ 2, y - symbolHeight)
                                            Dim points(2) As System.Drawing.Point
                                            points(0) = p1
                                            points(1) = p2
                                            points(2) = p3
                                            tmpGrfx.FillPolygon(b, points)
                                            points = Nothing
                                            p1 = Nothing
                                            p2 = Nothing
                                            p3 = Nothing
                                            y -= symbolHeight
                                        End If
                                    End If
                                    If (Me.pr_currentValueDisplay = LineWriterBehaviour.NumericValue OrElse Me.pr_currentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                                        Dim valueText As String = value.ToString()
                                        Dim fontHeight2 As SizeF = tmpGrfx.MeasureString(valueText, pr_currentFont)
                                        xs -= CInt(fontHeight2.Height \ 2)
                                        If Not pr_colors Is Nothing AndAlso pr_colors.Count > i Then            'HotFix, Ton passt sonst nicht
                                            CFont.DrawTextExt(tmpGrfx, pr_currentFont, valueText, pr_colors(i), 90, xs, y)
                                        Else
                                            CFont.DrawTextExt(tmpGrfx, pr_currentFont, valueText, ForeColor, 90, xs, y)
                                        End If
                                        fontHeight2 = Nothing
                                        valueText = Nothing
                                    End If
                            End Select
                            ' The brush is created per value and disposed here, once per
                            ' iteration.
                            b.Dispose()
                            b = Nothing
                        Next
                    End If
                End If

            End If


            ' Border and overlays go on after the markers so that they are never covered.
            If Me.pr_mode3D Then
                Call Draw3DBorder(Me, tmpGrfx, 1)
            End If

            ' A configured status address makes DrawInactive draw over the frame.
            If Me.StatusAdresse.BitAnzahl > 0 Then
                Me.DrawInactive(tmpGrfx)
            End If

            If Me.ValueIsInvalid Then
                Call Me.DrawInvalidOnlineValue(tmpGrfx, Me.Width, Me.Height, Me.ForeColor)
            End If

            If Not pr_tmpBMP Is Nothing Then
                ' The only drawing onto the screen Graphics; everything else went into pr_tmpBMP.
                pe.Graphics.DrawImage(pr_tmpBMP, 0, 0)
            End If

        Catch ex As Exception
        Finally
            ' The Graphics objects are disposed in every case, while the bitmaps are kept for the
            ' next paint.
            If tmpGrfx IsNot Nothing Then
                tmpGrfx.Dispose()
                tmpGrfx = Nothing
            End If
            If bg IsNot Nothing Then
                bg.Dispose()
                bg = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws one tick and one label for every labelingStepping-th category along the configured
    ''' edge. labelStep is the pixel distance between drawn labels, and labelingStepping is the
    ''' index step through pr_stringValues. Exceptions are swallowed, and the pen and brush are
    ''' disposed in Finally.
    ''' </summary>
    Private Sub drawXAxis(ByRef grfx As Graphics)

        If Not grfx Is Nothing Then
            Dim p As Pen = Nothing
            Dim b As SolidBrush = Nothing
            Try
                Dim fontHeight As Integer = 8
                Dim mode3DOffset As Integer = 0
                If pr_mode3D Then
                    mode3DOffset = 2
                End If
                ' Nothing is drawn unless the axis is wider than both 3D insets together.
                If pr_xAxisWidth > 0 AndAlso pr_xAxisWidth > 2 * mode3DOffset Then




                    If Not pr_stringValues Is Nothing AndAlso pr_stringValues.Count > 0 Then
                        p = New Pen(ForeColor, 1)
                        ' The brush is needed only for the Left and Right cases, where labels use
                        ' DrawString; Top and Bottom pass ForeColor to CFont.DrawTextExt.
                        If pr_position = SkalaPosition.Left OrElse pr_position = SkalaPosition.Right Then
                            b = New SolidBrush(ForeColor)
                        End If
                        Dim AxisColorARGB As Integer = ForeColor.ToArgb()
                        ' The height of one line of text is the minimum pixel distance between
                        ' neighbouring labels.
                        Dim fontHeight2 As Single = grfx.MeasureString("X", pr_currentFont).Height
                        Dim labelStep As Single
                        Dim labelingStepping As Integer
                        ' Automatic spacing with a caller step: pr_labelingStepping is raised in
                        ' place until step times gridWidth reaches the text height. For example,
                        ' gridWidth 4, step 1 and height 13 give step 4, so labels sit 16 pixels
                        ' apart and every 16th label is drawn. The raised field keeps its value
                        ' until SetXValues sets it again.
                        If pr_labelingStepping > 0 Then
                            If pr_valuesVisible = 0 AndAlso Not pr_zoomed AndAlso Not pr_dateRangeSelected Then
                                'automatische Labelanzeige (anhand des Cursors)
                                Do While pr_labelingStepping * pr_gridWidth < fontHeight2
                                    pr_labelingStepping += 1
                                Loop
                                labelStep = pr_gridWidth * pr_labelingStepping
                                labelingStepping = pr_labelingStepping * pr_gridWidth
                            Else
                                'automatische Labelanzeige (manuell gezoomt)
                                Dim valueStep As Single = CSng((pr_xAxisWidth - 1) / (pr_stringValues.Count - 1))
                                Dim actualStepping As Integer = pr_labelingStepping
                                Do While valueStep * pr_gridWidth * actualStepping < fontHeight2
                                    actualStepping += 1
                                Loop
                                labelStep = actualStepping * pr_gridWidth * valueStep
                                labelingStepping = actualStepping * pr_gridWidth
                            End If
                        Else
                            ' Preselected spacing uses the text height itself as both the pixel
                            ' step and the index step.
                            If pr_valuesVisible = 0 AndAlso Not pr_zoomed AndAlso Not pr_dateRangeSelected Then
                                'vorgewählte Labelanzeige
                                labelStep = CInt(fontHeight2)
                                labelingStepping = fontHeight2
                            Else
                                'manuell gezoomte Labelanzeige
                                Dim CellWidth As Single = CSng((pr_xAxisWidth - 1) / (pr_stringValues.Count - 1))
                                If CellWidth < fontHeight2 Then
                                    Dim ActualStepping As Integer = Math.Ceiling(fontHeight2 / CellWidth)
                                    labelingStepping = ActualStepping
                                    labelStep = CellWidth * ActualStepping


                                Else
                                    labelStep = CellWidth
                                    labelingStepping = 1
                                End If
                            End If
                        End If

                        ' A step of zero is excluded, so the For loops below always have a
                        ' positive Step.
                        If labelingStepping > 0 Then
                            Dim i1 As Integer = 0
                            Dim i2 As Integer = pr_stringValues.Count - 1
                            Dim j As Integer = 0
                            Select Case pr_position

                                Case SkalaPosition.Left
                                    ' j counts the label slots. Each slot lies labelStep pixels
                                    ' further from the offset, or from the far edge when the axis
                                    ' is reversed. A label whose half-height would cross the 3D
                                    ' inset is skipped, but j still advances, so the spacing stays
                                    ' regular.
                                    For i As Integer = i1 To i2 Step labelingStepping
                                        Dim realPos As Single
                                        If pr_xAxisReverse Then
                                            realPos = (Height - mode3DOffset) - (j * labelStep)
                                        Else
                                            realPos = pr_xAxisOffset + (j * labelStep)
                                        End If
                                        If CInt(realPos - (fontHeight2 / 2)) > mode3DOffset AndAlso CInt(realPos + (fontHeight2 / 2)) < (Height - mode3DOffset) Then
                                            grfx.DrawLine(p, mode3DOffset, CInt(realPos), mode3DOffset + fontHeight, CInt(realPos))
                                            grfx.DrawString(pr_stringValues(i), pr_currentFont, b, mode3DOffset + fontHeight, CInt(realPos - (fontHeight2 / 2)))
                                        End If
                                        j += 1
                                    Next
                                Case SkalaPosition.Right
                                    For i As Integer = i1 To i2 Step labelingStepping
                                        Dim realPos As Single
                                        If pr_xAxisReverse Then
                                            realPos = (Height - mode3DOffset) - (j * labelStep)
                                        Else
                                            realPos = pr_xAxisOffset + (j * labelStep)
                                        End If
                                        If CInt(realPos - (fontHeight2 / 2)) > mode3DOffset AndAlso CInt(realPos + (fontHeight2 / 2)) < (Height - mode3DOffset) Then
                                            ' The label is measured so that it can be
                                            ' right-aligned against the tick at the right edge.
                                            Dim wi As Single = grfx.MeasureString(pr_stringValues(i), pr_currentFont).Width
                                            grfx.DrawLine(p, Width - mode3DOffset - fontHeight, CInt(realPos), Width - mode3DOffset, CInt(realPos))
                                            grfx.DrawString(pr_stringValues(i), pr_currentFont, b, (Width - mode3DOffset - fontHeight) - wi, CInt(realPos - (fontHeight2 / 2)))
                                        End If
                                        j += 1
                                    Next

                                Case SkalaPosition.Top
                                    For i As Integer = i1 To i2 Step labelingStepping
                                        Dim realPos As Single
                                        If pr_xAxisReverse Then
                                            realPos = (Width - mode3DOffset) - (j * labelStep)
                                        Else
                                            realPos = pr_xAxisOffset + (j * labelStep)
                                        End If
                                        If CInt(realPos - (fontHeight2 / 2)) > mode3DOffset AndAlso CInt(realPos + (fontHeight2 / 2)) < (Width - mode3DOffset) Then
                                            Dim xString As Single = grfx.MeasureString(pr_stringValues(i), pr_currentFont).Width
                                            ' On Windows CE the rotated label's vertical extent is
                                            ' increased by the width of "-", at least 10 pixels,
                                            ' plus 1, and capped at Height - 1.
                                            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                                                Dim minimumSpace As Integer = CInt(grfx.MeasureString("-", pr_currentFont).Width)
                                                If minimumSpace < 10 Then minimumSpace = 10
                                                xString = xString + minimumSpace + 1
                                                If xString >= Height Then
                                                    xString = Height - 1
                                                End If
                                            End If
                                            grfx.DrawLine(p, CInt(realPos), mode3DOffset, CInt(realPos), mode3DOffset + fontHeight)

                                            ' The rotated text is anchored below the tick, lower
                                            ' by the label's measured width.
                                            CFont.DrawTextExt(grfx, pr_currentFont, pr_stringValues(i), ForeColor, 90, CInt(realPos - (fontHeight2 / 2)), (mode3DOffset + fontHeight) + xString)
                                        End If
                                        j += 1
                                    Next
                                Case SkalaPosition.Bottom
                                    For i As Integer = i1 To i2 Step labelingStepping
                                        Dim realPos As Single
                                        If pr_xAxisReverse Then
                                            realPos = (Width - mode3DOffset) - (j * labelStep)
                                        Else
                                            realPos = pr_xAxisOffset + (j * labelStep)
                                        End If
                                        If CInt(realPos - (fontHeight2 / 2)) > mode3DOffset AndAlso CInt(realPos + (fontHeight2 / 2)) < (Width - mode3DOffset) Then

                                            grfx.DrawLine(p, CInt(realPos), Height - mode3DOffset - fontHeight, CInt(realPos), Height - mode3DOffset)

                                            CFont.DrawTextExt(grfx, pr_currentFont, pr_stringValues(i), ForeColor, 90, CInt(realPos - (fontHeight2 / 2)), (Height - mode3DOffset - fontHeight))

                                        End If
                                        j += 1
                                    Next
                            End Select
                        End If
                    End If
                End If

            Catch ex As Exception
            Finally
                If p IsNot Nothing Then
                    p.Dispose()
                    p = Nothing
                End If
                If b IsNot Nothing Then
                    b.Dispose()
                    b = Nothing
                End If
            End Try
            ' The right-click flag is cleared after every X axis draw, whether or not anything was
            ' drawn.
            If pr_rightClicked Then
                pr_rightClicked = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the label step for the numeric axis: starting at 0.01, it multiplies by 10 until one
    ''' step spans at least one text height. For example, range 100, area 199 and height 13 pass
    ''' through 0.01, 0.1 and 1 (1.99 pixels per step) and stop at 10 (19.9 pixels). The result is
    ''' always 0.01 times a power of ten, or 0 for a zero range or on an error.
    ''' </summary>
    Private Function GetLargeStepSize(ByVal valueRange As Single, ByVal logicalArea As Single) As Double
        Dim Result As Double = 0
        Dim tmpGrfx As Graphics = Nothing
        Try
            If valueRange <> 0 Then
                Result = 0.01
                tmpGrfx = Me.CreateGraphics()
                ' Measuring needs a Graphics object, so one is created from the control and
                ' disposed in Finally.
                Dim minStepSize As Integer = Math.Ceiling(tmpGrfx.MeasureString("X", pr_currentFont).Height)
                Dim iterations As Double = Math.Floor(valueRange / Result)
                Dim pixelsPerStep As Single = logicalArea / iterations
                Do While pixelsPerStep < minStepSize
                    Result *= 10
                    iterations = valueRange / Result
                    pixelsPerStep = logicalArea / iterations
                Loop
            End If

        Catch
            Result = 0
        Finally
            If Not tmpGrfx Is Nothing Then
                tmpGrfx.Dispose()
                tmpGrfx = Nothing
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Picks the finest division of the label step (tenths, fifths or halves) whose spacing is more
    ''' than 5 pixels; 0 means no minor ticks. For example, 20 pixels between labels fail tenths (2)
    ''' and fifths (4) but pass halves (10), so step 10 gives minor ticks every 5.
    ''' </summary>
    Private Function GetSmallStepSize(ByVal largeStepSize As Double, ByVal largeLabelDistance As Integer) As Double
        Dim Result As Double = 0
        Try
            If largeStepSize > 0 AndAlso largeLabelDistance > 0 Then
                Dim minDistance As Integer = 5
                If largeLabelDistance / 10 > minDistance Then
                    Result = largeStepSize / 10
                ElseIf largeLabelDistance / 5 > minDistance Then
                    Result = largeStepSize / 5
                ElseIf largeLabelDistance / 2 > minDistance Then
                    'halved distance
                    Result = largeStepSize / 2
                End If
            End If
        Catch ex As Exception
            Result = 0
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Rounds value up to the next multiple of divisor, so the first tick is at or above the
    ''' minimum. For example, 23 with divisor 10 gives 30, and -23 gives -20 because VB Mod keeps
    ''' the sign of the dividend and the absolute remainder is added back.
    ''' </summary>
    Private Function GetDivident(ByVal value As Single, ByVal divisor As Single) As Single
        Try
            Dim rest As Single = Math.Abs(value Mod divisor)
            If rest = 0 Then
                Return value
            End If
            If value >= 0 Then
                Dim positiveDifference As Single = divisor - rest
                Return value + positiveDifference
            Else
                Return value + rest
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Draws the numeric axis into the cached background: long labelled ticks every labelScale,
    ''' short unlabelled ticks every tickScale, and then the caption. Nothing is drawn unless the
    ''' maximum exceeds the minimum. Exceptions are swallowed, and the pen and brush are disposed in
    ''' Finally.
    ''' </summary>
    Private Sub drawYAxis(ByVal grfx As Graphics)
        If Not grfx Is Nothing Then
            If pr_maxValue > pr_minValue Then
                Dim mode3DOffset As Integer = 0
                ' Here fontHeight is the 4-pixel length of the minor ticks, half the 8-pixel
                ' labelled ticks.
                Dim fontHeight As Integer = 4
                Dim AxisLength As Integer
                If pr_mode3D Then
                    mode3DOffset = 2
                End If
                Dim tickLength As Integer = 8
                Dim p As Pen = Nothing
                Dim b As SolidBrush = Nothing

                Try


                    p = New Pen(ForeColor, 1)
                    Select Case pr_position
                        Case SkalaPosition.Right, SkalaPosition.Left
                            ' Usable axis length in pixels inside the 3D inset; for Height 200
                            ' without 3D it is 199.
                            AxisLength = Me.Height - (2 * mode3DOffset) - 1
                        Case SkalaPosition.Bottom, SkalaPosition.Top
                            AxisLength = Me.Width - (2 * mode3DOffset) - 1
                    End Select
                    Dim valueRange As Single
                    If pr_minValue > 0 AndAlso pr_maxValue > 0 Then
                        valueRange = Math.Max(pr_minValue, pr_maxValue) - Math.Min(pr_minValue, pr_maxValue)
                    ElseIf pr_minValue < 0 AndAlso pr_maxValue < 0 Then
                        valueRange = Math.Abs(Math.Min(pr_minValue, pr_maxValue) - Math.Max(pr_minValue, pr_maxValue))
                    Else
                        valueRange = Math.Abs(pr_minValue) + Math.Abs(pr_maxValue)
                    End If
                    If valueRange <> 0 Then
                        b = New SolidBrush(ForeColor)
                        Dim stepSize As Single
                        ' Pixels per unit of value; a range of 0 to 100 over 199 pixels gives
                        ' 1.99.
                        stepSize = AxisLength / valueRange
                        Dim labelScale As Double = GetLargeStepSize(valueRange, AxisLength)
                        ' The pixel distance between labels, rounded to an integer, chooses the
                        ' minor step; 10 * 1.99 rounds to 20, which gives halves.
                        Dim tickScale As Double = GetSmallStepSize(labelScale, CInt(labelScale * stepSize))
                        Select Case pr_position
                            Case SkalaPosition.Left
                                Dim iStart As Single
                                Dim iEnd As Single
                                iStart = 0
                                iEnd = pr_maxValue

                                If labelScale > 0 Then
                                    iStart = GetDivident(pr_minValue, labelScale)
                                    ' Runs from the first multiple of the step at or above the
                                    ' minimum up to the maximum. Each value maps to AxisLength -
                                    ' (i - min) * stepSize, so the minimum sits at the bottom;
                                    ' with the numbers above, 50 lands at 99.5.
                                    For i As Double = iStart To iEnd Step labelScale

                                        ' The "0.##" format shows at most two decimals and drops
                                        ' trailing zeros.
                                        Dim stringYValue As String = i.ToString("0.##")
                                        Dim hw As Single = grfx.MeasureString(stringYValue, pr_currentFont).Height
                                        Dim realPos As Single = AxisLength - (i * stepSize) + (pr_minValue * stepSize)
                                        grfx.DrawLine(p, mode3DOffset, CInt(realPos), mode3DOffset + tickLength, CInt(realPos))
                                        ' The label is centred on its tick and then clamped so
                                        ' that it stays between the top inset and AxisLength minus
                                        ' the inset.
                                        realPos -= hw / 2
                                        If realPos < mode3DOffset Then
                                            realPos = mode3DOffset
                                        ElseIf realPos + hw > AxisLength - mode3DOffset Then
                                            realPos = (AxisLength - mode3DOffset) - hw
                                        End If
                                        grfx.DrawString(stringYValue, pr_currentFont, b, mode3DOffset + tickLength + 2, realPos)
                                        stringYValue = Nothing

                                    Next
                                End If

                                If tickScale > 0 Then
                                    iStart = GetDivident(pr_minValue, tickScale)
                                    For i As Double = iStart To iEnd Step tickScale
                                        Dim realPos As Single = AxisLength - (i * stepSize) + (pr_minValue * stepSize)
                                        grfx.DrawLine(p, mode3DOffset, CInt(realPos), mode3DOffset + fontHeight, CInt(realPos))

                                    Next
                                End If

                            Case SkalaPosition.Right
                                Dim iStart As Single
                                Dim iEnd As Single
                                iStart = 0
                                iEnd = pr_maxValue

                                If labelScale > 0 Then
                                    iStart = GetDivident(pr_minValue, labelScale)
                                    For i As Double = iStart To iEnd Step labelScale

                                        Dim stringYValue As String = i.ToString("0.##")
                                        Dim SF As SizeF = grfx.MeasureString(stringYValue, pr_currentFont)
                                        ' Same mapping as the left case, but the tick is drawn
                                        ' from the right edge and the label is right-aligned in
                                        ' front of it.
                                        Dim realPos As Single = AxisLength - (i * stepSize) + (pr_minValue * stepSize)
                                        grfx.DrawLine(p, Me.Width - mode3DOffset - tickLength, CInt(realPos), Me.Width - mode3DOffset, CInt(realPos))
                                        realPos -= SF.Height / 2
                                        If realPos < mode3DOffset Then
                                            realPos = mode3DOffset
                                        ElseIf realPos + SF.Height > AxisLength - mode3DOffset Then
                                            realPos = (AxisLength - mode3DOffset) - SF.Height
                                        End If
                                        grfx.DrawString(stringYValue, pr_currentFont, b, ((Me.Width - mode3DOffset - tickLength) - SF.Width) + 2, realPos)
                                        stringYValue = Nothing

                                    Next
                                End If

                                If tickScale > 0 Then
                                    iStart = GetDivident(pr_minValue, tickScale)
                                    For i As Double = iStart To iEnd Step tickScale
                                        Dim realPos As Single = AxisLength - (i * stepSize) + (pr_minValue * stepSize)
                                        grfx.DrawLine(p, Me.Width - mode3DOffset - fontHeight, CInt(realPos), Me.Width - mode3DOffset, CInt(realPos))
                                    Next
                                End If

                            Case SkalaPosition.Top
                                Dim iStart As Single
                                Dim iEnd As Single
                                iStart = 0
                                iEnd = pr_maxValue

                                If labelScale > 0 Then
                                    iStart = GetDivident(pr_minValue, labelScale)
                                    For i As Double = iStart To iEnd Step labelScale

                                        Dim stringValue As String = i.ToString("0.##")
                                        Dim SF As SizeF = grfx.MeasureString(stringValue, pr_currentFont)
                                        If Environment.OSVersion.Platform = PlatformID.WinCE Then
                                            ' On Windows CE the rotated label is pushed further
                                            ' from the edge by the width of "-".
                                            SF.Width = SF.Width + grfx.MeasureString("-", pr_currentFont).Width
                                        End If
                                        ' Horizontal mapping: (i - min) * stepSize pixels from the
                                        ' left, so the minimum sits at the left edge.
                                        Dim realPos As Single = i * stepSize - pr_minValue * stepSize
                                        grfx.DrawLine(p, CInt(realPos), mode3DOffset, CInt(realPos), mode3DOffset + tickLength)
                                        realPos -= SF.Height / 2
                                        If realPos < mode3DOffset Then
                                            realPos = mode3DOffset
                                        ElseIf realPos + SF.Height > AxisLength - mode3DOffset Then
                                            realPos = (AxisLength - mode3DOffset) - SF.Height

                                        End If
                                        ' The label is drawn at 90 degrees, with its anchor below
                                        ' the tick by the measured text width.
                                        CFont.DrawTextExt(grfx, pr_currentFont, stringValue, ForeColor, 90, CInt(realPos), CInt(mode3DOffset + tickLength + SF.Width))
                                        stringValue = Nothing

                                    Next
                                End If

                                If tickScale > 0 Then
                                    iStart = GetDivident(pr_minValue, tickScale)
                                    For i As Double = iStart To iEnd Step tickScale
                                        Dim realPos As Single = i * stepSize - pr_minValue * stepSize
                                        grfx.DrawLine(p, CInt(realPos), mode3DOffset, CInt(realPos), mode3DOffset + fontHeight)
                                    Next
                                End If

                            Case SkalaPosition.Bottom
                                Dim iStart As Single
                                Dim iEnd As Single
                                iStart = 0
                                iEnd = pr_maxValue

                                If labelScale > 0 Then
                                    iStart = GetDivident(pr_minValue, labelScale)
                                    For i As Double = iStart To iEnd Step labelScale

                                        Dim stringYValue As String = i.ToString("0.##")
                                        Dim SF As SizeF = grfx.MeasureString(stringYValue, pr_currentFont)
                                        Dim realPos As Single = (i * stepSize) - (pr_minValue * stepSize)
                                        grfx.DrawLine(p, CInt(realPos), Me.Height - mode3DOffset, CInt(realPos), Me.Height - mode3DOffset - tickLength)
                                        realPos -= SF.Height / 2
                                        If realPos < mode3DOffset Then
                                            realPos = mode3DOffset
                                        ElseIf realPos + SF.Height > AxisLength - mode3DOffset Then
                                            realPos = (AxisLength - mode3DOffset) - SF.Height
                                        End If
                                        ' Rotated labels sit just above the bottom ticks, 2 pixels
                                        ' clear of them.
                                        CFont.DrawTextExt(grfx, pr_currentFont, stringYValue, ForeColor, 90, CInt(realPos), Me.Height - mode3DOffset - tickLength - 2)
                                        stringYValue = Nothing

                                    Next
                                End If

                                If tickScale > 0 Then
                                    iStart = GetDivident(pr_minValue, tickScale)
                                    For i As Double = iStart To iEnd Step tickScale
                                        Dim realPos As Single = (i * stepSize) - (pr_minValue * stepSize)
                                        grfx.DrawLine(p, CInt(realPos), Me.Height - mode3DOffset, CInt(realPos), Me.Height - mode3DOffset - fontHeight)
                                    Next
                                End If
                        End Select

                    End If
                    ' The caption text is fetched for the current language (GetFieldtext takes a
                    ' one-based language) and drawn upright on the side opposite the ticks: at the
                    ' right for Left, the left for Right, the bottom for Top, and the top for
                    ' Bottom.
                    Dim fieldTextValue As String = GetFieldtext(pr_textNr, Projekt.AktuelleSprache + 1)
                    If Not fieldTextValue Is Nothing AndAlso Not fieldTextValue = String.Empty Then
                        If Not pr_currentFont Is Nothing Then
                            Dim Textgröße As SizeF
                            Textgröße = grfx.MeasureString(fieldTextValue, pr_currentFont)

                            Dim x As Single
                            Dim y As Single
                            Select Case pr_position
                                Case SkalaPosition.Left
                                    x = Me.Width - Textgröße.Width - 2 - mode3DOffset
                                Case SkalaPosition.Right
                                    x = (2 + mode3DOffset)
                                Case SkalaPosition.Top
                                    y = Me.Height - Textgröße.Height - 2 - mode3DOffset
                                Case SkalaPosition.Bottom
                                    y = (2 + mode3DOffset)
                            End Select
                            ' TextAlignment then places the caption along the axis at the start,
                            ' the centre or the end, inside a 2-pixel margin plus the 3D inset.
                            Select Case pr_position
                                Case SkalaPosition.Right, SkalaPosition.Left
                                    Select Case pr_textAlign
                                        Case SkalaTextAlign.LeftTop
                                            y = (2 + mode3DOffset)
                                        Case SkalaTextAlign.Center
                                            y = CInt((Me.Height / 2) - (Textgröße.Height / 2))
                                        Case SkalaTextAlign.RightBottom
                                            y = Me.Height - Textgröße.Height - 2 - mode3DOffset
                                    End Select
                                Case SkalaPosition.Bottom, SkalaPosition.Top
                                    Select Case pr_textAlign
                                        Case SkalaTextAlign.LeftTop
                                            x = (2 + mode3DOffset)
                                        Case SkalaTextAlign.Center
                                            x = CInt((Me.Width / 2) - (Textgröße.Width / 2))
                                        Case SkalaTextAlign.RightBottom
                                            x = Me.Width - Textgröße.Width - 2 - mode3DOffset
                                    End Select

                            End Select
                            ' The brush is still Nothing when the value range was zero, so it is
                            ' created here for the caption.
                            If b Is Nothing Then
                                b = New SolidBrush(ForeColor)
                            End If
                            grfx.DrawString(fieldTextValue, pr_currentFont, b, x, y)
                            Textgröße = Nothing
                        End If

                    End If
                    fieldTextValue = Nothing
                Catch ex As Exception
                Finally
                    If p IsNot Nothing Then
                        p.Dispose()
                        p = Nothing
                    End If
                    If b IsNot Nothing Then
                        b.Dispose()
                        b = Nothing
                    End If
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads an address as a Single. One to 16 bits go through LesePVA. Wider addresses go through
    ''' LesePV32Real when the variable type is VDF_REAL or the display mode is Fließkomma. In
    ''' Hexadezimal mode, the four low bytes of LesePVA's result are reassembled as a hexadecimal
    ''' literal, most significant byte first, and parsed with CLng. Any other case uses LesePVA. A
    ''' BitAnzahl of 0 or below, or any exception, returns 0.
    ''' </summary>
    Private Function GetPVValue(ByVal pv As PVADR) As Single
        Dim hlp() As Byte = Nothing
        Dim result_h As String = Nothing
        Try
            If (pv.BitAnzahl > 0) AndAlso (pv.BitAnzahl <= 16) Then
                Return LesePVA(pv)
            ElseIf pv.BitAnzahl > 16 Then
                '32 Bit
                If VDF(pv.GR, pv.PV).VariablenTyp = VDF_VarTypen.VDF_REAL OrElse pr_AnzeigeAls = AnzeigeAlsPV.Fließkomma Then
                    Return LesePV32Real(pv)

                Else
                    If pr_AnzeigeAls = AnzeigeAlsPV.Hexadezimal Then
                        hlp = System.BitConverter.GetBytes(LesePVA(pv))
                        result_h = ""
                        result_h = result_h & Strings.Right("00" & Hex(hlp(3)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(2)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(1)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(0)), 2)

                        Return CLng("&H" & result_h)
                    Else
                        Return LesePVA(pv)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim Msg As String
            Msg = ex.ToString
            Msg = ""
        Finally
            hlp = Nothing
            result_h = Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same branching as GetPVValue, but 1 to 16-bit addresses are read with LesePV16 and wider
    ''' integer addresses with LesePV32.
    ''' </summary>
    Private Function GetPVValue_OLD(ByVal pv As PVADR) As Single
        Dim hlp() As Byte = Nothing
        Dim result_h As String = Nothing
        Try
            If (pv.BitAnzahl > 0) AndAlso (pv.BitAnzahl <= 16) Then
                Return LesePV16(pv)
            ElseIf pv.BitAnzahl > 16 Then
                '32 Bit
                If VDF(pv.GR, pv.PV).VariablenTyp = VDF_VarTypen.VDF_REAL OrElse pr_AnzeigeAls = AnzeigeAlsPV.Fließkomma Then
                    Return LesePV32Real(pv)

                Else
                    If pr_AnzeigeAls = AnzeigeAlsPV.Hexadezimal Then
                        hlp = System.BitConverter.GetBytes(LesePV32(pv))
                        result_h = ""
                        result_h = result_h & Strings.Right("00" & Hex(hlp(3)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(2)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(1)), 2)
                        result_h = result_h & Strings.Right("00" & Hex(hlp(0)), 2)

                        Return CLng("&H" & result_h)
                    Else
                        Return LesePV32(pv)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim Msg As String
            Msg = ex.ToString
            Msg = ""
        Finally
            hlp = Nothing
            result_h = Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Polls the addresses and decides whether to repaint. An address with BitAnzahl 0 leaves its
    ''' value at 0. Change flags are set here and cleared by OnPaint. With a main address, the live
    ''' value goes into pr_values(0). Without one, only the configured addresses overwrite the
    ''' pushed-in range and limits. Exceptions are swallowed.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            Dim tMinValue As Single
            Dim tMaxValue As Single
            Dim tMinGrenze As Single
            Dim tMaxGrenze As Single

            If Me.MinAdresse.BitAnzahl > 0 Then
                tMinValue = Me.GetPVValue(Me.MinAdresse)
            End If
            If Me.MaxAdresse.BitAnzahl > 0 Then
                tMaxValue = Me.GetPVValue(Me.MaxAdresse)
            End If
            If Me.MinGWAdresse.BitAnzahl > 0 Then
                tMinGrenze = Me.GetPVValue(Me.MinGWAdresse)
            End If
            If Me.MaxGWAdresse.BitAnzahl > 0 Then
                tMaxGrenze = Me.GetPVValue(Me.MaxGWAdresse)
            End If
            ' Faktor scales the range and the limits but Offset is not added to them, unlike the
            ' current value.
            If NebenAdressenBerechnung Then
                If Not Me.Faktor = 0 And Not Me.Faktor = 1 Then
                    tMinValue = tMinValue * Me.Faktor
                    tMaxValue = tMaxValue * Me.Faktor
                    tMinGrenze = tMinGrenze * Me.Faktor
                    tMaxGrenze = tMaxGrenze * Me.Faktor
                End If
            End If
            ' The flags compare against the stored values before they are overwritten below, so
            ' they record whether the background must be rebuilt.
            If Not tMaxGrenze = pr_maxGrenz OrElse Not tMinGrenze = pr_minGrenz Then
                pr_GWChanged = True
            End If
            If Not tMaxValue = pr_maxValue OrElse Not tMinValue = pr_minValue Then
                pr_minMaxChanged = True
            End If
            If Me.PVADResse.BitAnzahl > 0 Then
                Dim currentValue As Single = GetPVValue(Me.PVADResse)
                ' Faktor and Offset are applied unless they are the identity; for example, raw 500
                ' with Faktor 0.1 and Offset -10 gives 40.
                If Not (Me.Faktor = 1 AndAlso Me.Offset = 0) Then
                    currentValue = (currentValue * Me.Faktor) + Me.Offset
                End If
                ' Without a minimum address, the range defaults to the full span of the value
                ' type: the Short range up to 16 bits, half the Single range for real or floating
                ' display, 0 to Integer.MaxValue in hex mode, and the Integer range otherwise.
                ' Halving the Single bounds keeps max - min within the Single range.
                If Me.MinAdresse.BitAnzahl <= 0 Then
                    If Me.PVADResse.BitAnzahl <= 16 Then
                        tMinValue = Short.MinValue
                    ElseIf Me.PVADResse.BitAnzahl > 16 Then
                        If VDF(Me.PVADResse.GR, Me.PVADResse.PV).VariablenTyp = VDF_VarTypen.VDF_REAL OrElse pr_AnzeigeAls = AnzeigeAlsPV.Fließkomma Then
                            tMinValue = [Single].MinValue / 2
                        Else
                            If pr_AnzeigeAls = AnzeigeAlsPV.Hexadezimal Then
                                tMinValue = 0
                            Else
                                tMinValue = Integer.MinValue
                            End If
                        End If
                    End If
                    If Not tMinValue = pr_minValue Then
                        pr_minMaxChanged = True
                    End If

                End If
                If Me.MaxAdresse.BitAnzahl <= 0 Then
                    If Me.PVADResse.BitAnzahl <= 16 Then
                        tMaxValue = Short.MaxValue
                    ElseIf Me.PVADResse.BitAnzahl > 16 Then
                        If VDF(Me.PVADResse.GR, Me.PVADResse.PV).VariablenTyp = VDF_VarTypen.VDF_REAL OrElse pr_AnzeigeAls = AnzeigeAlsPV.Fließkomma Then
                            tMaxValue = [Single].MaxValue / 2
                        Else
                            If pr_AnzeigeAls = AnzeigeAlsPV.Hexadezimal Then
                                tMaxValue = Integer.MaxValue
                            Else
                                tMaxValue = Integer.MaxValue
                            End If
                        End If
                    End If
                    If Not tMaxValue = pr_maxValue Then
                        pr_minMaxChanged = True
                    End If

                End If
                ' Index 0 must exist before the comparison below, so an empty or missing list gets
                ' a single 0.
                If Me.pr_values Is Nothing Then
                    Me.pr_values = New List(Of Double)
                End If
                If Me.pr_values.Count = 0 Then
                    Me.pr_values.Add(0)
                End If
                ' A changed current value counts only when a marker is displayed; a changed range
                ' or limit always counts. Storing and invalidating happen together, so OnPaint
                ' sees a consistent set.
                If (Not currentValue = Me.pr_values(0) AndAlso Me.pr_currentValueDisplay <> LineWriterBehaviour.None) OrElse Not tMinValue = Me.pr_minValue OrElse Not tMaxValue = pr_maxValue OrElse Not tMinGrenze = pr_minGrenz OrElse Not tMaxGrenze = pr_maxGrenz Then
                    Me.pr_values(0) = currentValue
                    Me.pr_minValue = tMinValue
                    Me.pr_maxValue = tMaxValue
                    Me.pr_minGrenz = tMinGrenze
                    Me.pr_maxGrenz = tMaxGrenze
                    Me.Invalidate()
                End If

            Else


                ' Only values that have an address are overwritten, so a range set through SetMin,
                ' SetMax or SetCurrentValues is kept for the unaddressed bounds.
                If Me.MinAdresse.BitAnzahl > 0 AndAlso Not tMinValue = Me.pr_minValue Then
                    Me.pr_minValue = tMinValue
                End If
                If Me.MaxAdresse.BitAnzahl > 0 AndAlso Not tMaxValue = Me.pr_maxValue Then
                    Me.pr_maxValue = tMaxValue
                End If
                If Me.MaxGWAdresse.BitAnzahl > 0 AndAlso Not tMaxGrenze = Me.pr_maxGrenz Then
                    Me.pr_maxGrenz = tMaxGrenze
                End If
                If Me.MinGWAdresse.BitAnzahl > 0 AndAlso Not tMinGrenze = Me.pr_minGrenz Then
                    Me.pr_minGrenz = tMinGrenze
                End If
                ' Repaints when new pushed data has something to show, either markers or X axis
                ' labels, or when the range or limits changed.
                If (pr_newValuesFromDBReport AndAlso Me.pr_currentValueDisplay <> LineWriterBehaviour.None) OrElse (pr_newValuesFromDBReport AndAlso Me.pr_xAxisMode) OrElse pr_minMaxChanged OrElse pr_GWChanged Then
                    ' Returning here also skips the reset below, so pr_newValuesFromDBReport stays
                    ' set and the next call tries again.
                    If BinAmLayerAktualisieren Then
                        Exit Sub
                    End If
                    Invalidate()
                End If
                pr_newValuesFromDBReport = False
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A right-button release sets pr_rightClicked, which drawXAxis clears; every mouse-up is then
    ''' forwarded to SetzeSystemEreignisMaustaste.
    ''' </summary>
    Private Sub Skala_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Right Then

            pr_rightClicked = True
        End If

        Call SetzeSystemEreignisMaustaste(e)
    End Sub


End Class
