''' <summary>
''' Runs a color-picker form that keeps the current color both as ARGB channel bytes and as hue,
''' saturation and value integers, and converts between the two models so they stay in step. A click
''' or drag on the color-wheel panel turns the pointer's angle and distance from the circle center
''' into hue and saturation at full value. Editing either set of spinners converts to the other
''' model and repaints the wheel bitmap with a path gradient brush built from 73 rim points and
''' matching surround colors. Twenty-two fixed palette swatches and a list of named non-system
''' colors each set the selected color directly, and Enter closes the form with OK. Every route ends
''' in _selectedColor, which the SelectedColor property exposes; the circle center, radius and wheel
''' bitmap must be set before the wheel is hit-tested or redrawn.
''' </summary>
Public Class CustomColorDialog
    Private Enum ColorModificationSource
        None
        ColorCircle
        RGB_Alpha
        RGB_Red
        RGB_Green
        RGB_Blue
        HSV_Hue
        HSV_Saturation
        HSV_Value
    End Enum

    Public Sub New(selectedColor As Color)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If selectedColor = Nothing Then
            ' A default Color structure (Color.Empty) compares equal to Nothing here, so it is
            ' replaced with opaque black and the dialog always starts from a concrete ARGB value.
            _selectedColor = Color.FromArgb(255, 0, 0, 0)
        Else
            _selectedColor = selectedColor
        End If
    End Sub

    Private _selectedColor As Color
    ''' <summary>
    ''' Reads and writes the same backing field that every picking handler assigns, so after the
    ''' form closes it returns the last color chosen by any route.
    ''' </summary>
    Public Property SelectedColor As Color
        Get
            Return _selectedColor
        End Get
        Set(value As Color)
            _selectedColor = value
        End Set
    End Property

    Private _texturedBMP As Bitmap
    Private _linearGradientBMP As Bitmap
    ''' <summary>
    ''' Wheel image. The spinner handlers replace it with a freshly painted bitmap of the same size
    ''' and dispose the old one, and CalculateNewColor reads and writes its pixels at the pointer
    ''' position.
    ''' </summary>
    Private _ColorWheelBMP As Bitmap
    ''' <summary>
    ''' Center and radius of the color wheel, in the same pixel coordinates as the mouse events.
    ''' They are used by the hit test in CalculateNewColor, by GetColorCirclePointFromHSV and to lay
    ''' out the gradient brush points.
    ''' </summary>
    Private _circleCenter As Point
    Private _circleRadius As Integer
    Private _circleRegion As Region
    Private _AlphaRegion As Region
    Private _RedRegion As Region
    Private _GreenRegion As Region
    Private _BlueRegion As Region
    Private _HRegion As Region
    Private _SRegion As Region
    Private _VRegion As Region
    ''' <summary>
    ''' Wheel picking runs only while this is None or ColorCircle, and MouseUp sets it back to None
    ''' after a pick.
    ''' </summary>
    Private _modificationSource As ColorModificationSource
    Private _colorPointX As Integer
    Private _colorPointY As Integer

    Private _RGBFactor As Double
    Private _HFactor As Double
    Private _SVFactor As Double

    ''' <summary>
    ''' Channel bytes of the current color. They feed GetColors, and every color that
    ''' RGBColorFromHSV builds takes its alpha from _Alpha.
    ''' </summary>
    Private _Alpha As Byte
    Private _Red As Byte
    Private _Green As Byte
    Private _Blue As Byte

    ''' <summary>
    ''' Hue in degrees (kept within 0 to 359 by the wrap steps), with saturation and value on a 0 to
    ''' 255 scale rather than percentages.
    ''' </summary>
    Private _H As Integer
    Private _S As Integer
    Private _V As Integer

    Private Function GetColors() As Color()
        ' The surround colors sweep blue, then green, then red in steps of 5. The other channels
        ' and alpha keep their current values. A path gradient brush takes no more surround colors
        ' than its path has points, so only the first 73, one for each point of GetPoints, are
        ' returned: the blue sweep and the green one up to 100.
        Return (New Color() {Color.FromArgb(_Alpha, _Red, _Green, 0), Color.FromArgb(_Alpha, _Red, _Green, 5), Color.FromArgb(_Alpha, _Red, _Green, 10), Color.FromArgb(_Alpha, _Red, _Green, 15), Color.FromArgb(_Alpha, _Red, _Green, 20), Color.FromArgb(_Alpha, _Red, _Green, 25), Color.FromArgb(_Alpha, _Red, _Green, 30), Color.FromArgb(_Alpha, _Red, _Green, 35), Color.FromArgb(_Alpha, _Red, _Green, 40), Color.FromArgb(_Alpha, _Red, _Green, 45), Color.FromArgb(_Alpha, _Red, _Green, 50), Color.FromArgb(_Alpha, _Red, _Green, 55), Color.FromArgb(_Alpha, _Red, _Green, 60), Color.FromArgb(_Alpha, _Red, _Green, 65), Color.FromArgb(_Alpha, _Red, _Green, 70), Color.FromArgb(_Alpha, _Red, _Green, 75), Color.FromArgb(_Alpha, _Red, _Green, 80), Color.FromArgb(_Alpha, _Red, _Green, 85), Color.FromArgb(_Alpha, _Red, _Green, 90), Color.FromArgb(_Alpha, _Red, _Green, 95), Color.FromArgb(_Alpha, _Red, _Green, 100), Color.FromArgb(_Alpha, _Red, _Green, 105), Color.FromArgb(_Alpha, _Red, _Green, 110), Color.FromArgb(_Alpha, _Red, _Green, 115), Color.FromArgb(_Alpha, _Red, _Green, 120), Color.FromArgb(_Alpha, _Red, _Green, 125), Color.FromArgb(_Alpha, _Red, _Green, 130), Color.FromArgb(_Alpha, _Red, _Green, 135), Color.FromArgb(_Alpha, _Red, _Green, 140), Color.FromArgb(_Alpha, _Red, _Green, 145), Color.FromArgb(_Alpha, _Red, _Green, 150), Color.FromArgb(_Alpha, _Red, _Green, 155), Color.FromArgb(_Alpha, _Red, _Green, 160), Color.FromArgb(_Alpha, _Red, _Green, 165), Color.FromArgb(_Alpha, _Red, _Green, 170), Color.FromArgb(_Alpha, _Red, _Green, 175), Color.FromArgb(_Alpha, _Red, _Green, 180), Color.FromArgb(_Alpha, _Red, _Green, 185), Color.FromArgb(_Alpha, _Red, _Green, 190), Color.FromArgb(_Alpha, _Red, _Green, 195), Color.FromArgb(_Alpha, _Red, _Green, 200), Color.FromArgb(_Alpha, _Red, _Green, 205), Color.FromArgb(_Alpha, _Red, _Green, 210), Color.FromArgb(_Alpha, _Red, _Green, 215), Color.FromArgb(_Alpha, _Red, _Green, 220), Color.FromArgb(_Alpha, _Red, _Green, 225), Color.FromArgb(_Alpha, _Red, _Green, 230), Color.FromArgb(_Alpha, _Red, _Green, 235), Color.FromArgb(_Alpha, _Red, _Green, 240), Color.FromArgb(_Alpha, _Red, _Green, 245), Color.FromArgb(_Alpha, _Red, _Green, 250), Color.FromArgb(_Alpha, _Red, _Green, 255), Color.FromArgb(_Alpha, _Red, 0, _Blue), Color.FromArgb(_Alpha, _Red, 5, _Blue), Color.FromArgb(_Alpha, _Red, 10, _Blue), Color.FromArgb(_Alpha, _Red, 15, _Blue), Color.FromArgb(_Alpha, _Red, 20, _Blue), Color.FromArgb(_Alpha, _Red, 25, _Blue), Color.FromArgb(_Alpha, _Red, 30, _Blue), Color.FromArgb(_Alpha, _Red, 35, _Blue), Color.FromArgb(_Alpha, _Red, 40, _Blue), Color.FromArgb(_Alpha, _Red, 45, _Blue), Color.FromArgb(_Alpha, _Red, 50, _Blue), Color.FromArgb(_Alpha, _Red, 55, _Blue), Color.FromArgb(_Alpha, _Red, 60, _Blue), Color.FromArgb(_Alpha, _Red, 65, _Blue), Color.FromArgb(_Alpha, _Red, 70, _Blue), Color.FromArgb(_Alpha, _Red, 75, _Blue), Color.FromArgb(_Alpha, _Red, 80, _Blue), Color.FromArgb(_Alpha, _Red, 85, _Blue), Color.FromArgb(_Alpha, _Red, 90, _Blue), Color.FromArgb(_Alpha, _Red, 95, _Blue), Color.FromArgb(_Alpha, _Red, 100, _Blue), Color.FromArgb(_Alpha, _Red, 105, _Blue), Color.FromArgb(_Alpha, _Red, 110, _Blue), Color.FromArgb(_Alpha, _Red, 115, _Blue), Color.FromArgb(_Alpha, _Red, 120, _Blue), Color.FromArgb(_Alpha, _Red, 125, _Blue), Color.FromArgb(_Alpha, _Red, 130, _Blue), Color.FromArgb(_Alpha, _Red, 135, _Blue), Color.FromArgb(_Alpha, _Red, 140, _Blue), Color.FromArgb(_Alpha, _Red, 145, _Blue), Color.FromArgb(_Alpha, _Red, 150, _Blue), Color.FromArgb(_Alpha, _Red, 155, _Blue), Color.FromArgb(_Alpha, _Red, 160, _Blue), Color.FromArgb(_Alpha, _Red, 165, _Blue), Color.FromArgb(_Alpha, _Red, 170, _Blue), Color.FromArgb(_Alpha, _Red, 175, _Blue), Color.FromArgb(_Alpha, _Red, 180, _Blue), Color.FromArgb(_Alpha, _Red, 185, _Blue), Color.FromArgb(_Alpha, _Red, 190, _Blue), Color.FromArgb(_Alpha, _Red, 195, _Blue), Color.FromArgb(_Alpha, _Red, 200, _Blue), Color.FromArgb(_Alpha, _Red, 205, _Blue), Color.FromArgb(_Alpha, _Red, 210, _Blue), Color.FromArgb(_Alpha, _Red, 215, _Blue), Color.FromArgb(_Alpha, _Red, 220, _Blue), Color.FromArgb(_Alpha, _Red, 225, _Blue), Color.FromArgb(_Alpha, _Red, 230, _Blue), Color.FromArgb(_Alpha, _Red, 235, _Blue), Color.FromArgb(_Alpha, _Red, 240, _Blue), Color.FromArgb(_Alpha, _Red, 245, _Blue), Color.FromArgb(_Alpha, _Red, 250, _Blue), Color.FromArgb(_Alpha, _Red, 255, _Blue), Color.FromArgb(_Alpha, 0, _Green, _Blue), Color.FromArgb(_Alpha, 5, _Green, _Blue), Color.FromArgb(_Alpha, 10, _Green, _Blue), Color.FromArgb(_Alpha, 15, _Green, _Blue), Color.FromArgb(_Alpha, 20, _Green, _Blue), Color.FromArgb(_Alpha, 25, _Green, _Blue), Color.FromArgb(_Alpha, 30, _Green, _Blue), Color.FromArgb(_Alpha, 35, _Green, _Blue), Color.FromArgb(_Alpha, 40, _Green, _Blue), Color.FromArgb(_Alpha, 45, _Green, _Blue), Color.FromArgb(_Alpha, 50, _Green, _Blue), Color.FromArgb(_Alpha, 55, _Green, _Blue), Color.FromArgb(_Alpha, 60, _Green, _Blue), Color.FromArgb(_Alpha, 65, _Green, _Blue), Color.FromArgb(_Alpha, 70, _Green, _Blue), Color.FromArgb(_Alpha, 75, _Green, _Blue), Color.FromArgb(_Alpha, 80, _Green, _Blue), Color.FromArgb(_Alpha, 85, _Green, _Blue), Color.FromArgb(_Alpha, 90, _Green, _Blue), Color.FromArgb(_Alpha, 95, _Green, _Blue), Color.FromArgb(_Alpha, 100, _Green, _Blue), Color.FromArgb(_Alpha, 105, _Green, _Blue), Color.FromArgb(_Alpha, 110, _Green, _Blue), Color.FromArgb(_Alpha, 115, _Green, _Blue), Color.FromArgb(_Alpha, 120, _Green, _Blue), Color.FromArgb(_Alpha, 125, _Green, _Blue), Color.FromArgb(_Alpha, 130, _Green, _Blue), Color.FromArgb(_Alpha, 135, _Green, _Blue), Color.FromArgb(_Alpha, 140, _Green, _Blue), Color.FromArgb(_Alpha, 145, _Green, _Blue), Color.FromArgb(_Alpha, 150, _Green, _Blue), Color.FromArgb(_Alpha, 155, _Green, _Blue), Color.FromArgb(_Alpha, 160, _Green, _Blue), Color.FromArgb(_Alpha, 165, _Green, _Blue), Color.FromArgb(_Alpha, 170, _Green, _Blue), Color.FromArgb(_Alpha, 175, _Green, _Blue), Color.FromArgb(_Alpha, 180, _Green, _Blue), Color.FromArgb(_Alpha, 185, _Green, _Blue), Color.FromArgb(_Alpha, 190, _Green, _Blue), Color.FromArgb(_Alpha, 195, _Green, _Blue), Color.FromArgb(_Alpha, 200, _Green, _Blue), Color.FromArgb(_Alpha, 205, _Green, _Blue), Color.FromArgb(_Alpha, 210, _Green, _Blue), Color.FromArgb(_Alpha, 215, _Green, _Blue), Color.FromArgb(_Alpha, 220, _Green, _Blue), Color.FromArgb(_Alpha, 225, _Green, _Blue), Color.FromArgb(_Alpha, 230, _Green, _Blue), Color.FromArgb(_Alpha, 235, _Green, _Blue), Color.FromArgb(_Alpha, 240, _Green, _Blue), Color.FromArgb(_Alpha, 245, _Green, _Blue), Color.FromArgb(_Alpha, 250, _Green, _Blue), Color.FromArgb(_Alpha, 0, _Green, _Blue)}).Take(73).ToArray()
    End Function

    ''' <summary>
    ''' Produces 73 rim points at 5-degree steps from 0 to 360, so the last point coincides with the
    ''' first and closes the outline. The count matches the 73 colors from GetColors, because the
    ''' brush pairs points and surround colors by index. The first point sits one pixel inside the
    ''' radius.
    ''' </summary>
    Private Function GetPoints(radius As Double, centerPoint As Point) As Point()

        Return New Point() {GetPoint(0, radius - 1, centerPoint), GetPoint(5, radius, centerPoint), GetPoint(10, radius, centerPoint), GetPoint(15, radius, centerPoint), GetPoint(20, radius, centerPoint), GetPoint(25, radius, centerPoint), GetPoint(30, radius, centerPoint), GetPoint(35, radius, centerPoint), GetPoint(40, radius, centerPoint), GetPoint(45, radius, centerPoint), GetPoint(50, radius, centerPoint), GetPoint(55, radius, centerPoint), GetPoint(60, radius, centerPoint), GetPoint(65, radius, centerPoint), GetPoint(70, radius, centerPoint), GetPoint(75, radius, centerPoint), GetPoint(80, radius, centerPoint), GetPoint(85, radius, centerPoint), GetPoint(90, radius, centerPoint), GetPoint(95, radius, centerPoint), GetPoint(100, radius, centerPoint), GetPoint(105, radius, centerPoint), GetPoint(110, radius, centerPoint), GetPoint(115, radius, centerPoint), GetPoint(120, radius, centerPoint), GetPoint(125, radius, centerPoint), GetPoint(130, radius, centerPoint), GetPoint(135, radius, centerPoint), GetPoint(140, radius, centerPoint), GetPoint(145, radius, centerPoint), GetPoint(150, radius, centerPoint), GetPoint(155, radius, centerPoint), GetPoint(160, radius, centerPoint), GetPoint(165, radius, centerPoint), GetPoint(170, radius, centerPoint), GetPoint(175, radius, centerPoint), GetPoint(180, radius, centerPoint), GetPoint(185, radius, centerPoint), GetPoint(190, radius, centerPoint), GetPoint(195, radius, centerPoint), GetPoint(200, radius, centerPoint), GetPoint(205, radius, centerPoint), GetPoint(210, radius, centerPoint), GetPoint(215, radius, centerPoint), GetPoint(220, radius, centerPoint), GetPoint(225, radius, centerPoint), GetPoint(230, radius, centerPoint), GetPoint(235, radius, centerPoint), GetPoint(240, radius, centerPoint), GetPoint(245, radius, centerPoint), GetPoint(250, radius, centerPoint), GetPoint(255, radius, centerPoint), GetPoint(260, radius, centerPoint), GetPoint(265, radius, centerPoint), GetPoint(270, radius, centerPoint), GetPoint(275, radius, centerPoint), GetPoint(280, radius, centerPoint), GetPoint(285, radius, centerPoint), GetPoint(290, radius, centerPoint), GetPoint(295, radius, centerPoint), GetPoint(300, radius, centerPoint), GetPoint(305, radius, centerPoint), GetPoint(310, radius, centerPoint), GetPoint(315, radius, centerPoint), GetPoint(320, radius, centerPoint), GetPoint(325, radius, centerPoint), GetPoint(330, radius, centerPoint), GetPoint(335, radius, centerPoint), GetPoint(340, radius, centerPoint), GetPoint(345, radius, centerPoint), GetPoint(350, radius, centerPoint), GetPoint(355, radius, centerPoint), GetPoint(360, radius, centerPoint)}
    End Function

    Private Function GetPoint(degrees As Double, radius As Double, centerPoint As Point) As Point
        ' Angles are shifted by -135 degrees, and because screen y grows downward they run
        ' clockwise. For center (100,100), radius 100 and degrees 0, the angle is -135, cos and
        ' sin are both about -0.707, and the result is (29,29), the upper left of the circle.
        Dim x As Integer = Convert.ToInt32(centerPoint.X + radius * Math.Cos((degrees - 135) * ((Math.PI * 2.0) / 360.0)))
        Dim y As Integer = Convert.ToInt32(centerPoint.Y + radius * Math.Sin((degrees - 135) * ((Math.PI * 2.0) / 360.0)))

        Return New Point(x, y)
    End Function

    ''' <summary>
    ''' Reverses the wheel pick: hue gives the angle and saturation scales the radius, so S = 255
    ''' lands on the rim and S = 0 on the center. For S = 128 and radius 100 the distance is about
    ''' 50.2. A hue of 360 or more is reduced by 360 once.
    ''' </summary>
    Private Function GetColorCirclePointFromHSV() As Point
        Dim deg As Integer = _H
        If deg >= 360 Then
            deg = _H - 360
        End If

        Return GetPoint(deg, (CDbl(_S) / 255) * _circleRadius, _circleCenter)
    End Function

    ''' <summary>
    ''' Writes _V, _H and _S from the three channel bytes instead of returning them. V is the
    ''' largest channel, and the spread between the largest and smallest channels drives both hue
    ''' and saturation.
    ''' </summary>
    Private Sub GetHSVFromRGB(Red As Byte, Green As Byte, Blue As Byte)
        Dim max, min, delc As Integer: max = 0 : min = 0 : delc = 0

        max = Math.Max(Red, Green)
        max = Math.Max(max, Blue)

        min = Math.Min(Red, Green)
        min = Math.Min(min, Blue)
        Me._V = max

        delc = max - min
        Dim h As Double = 0.0R

        ' Grey input, with all channels equal, has no hue, so 0 is used; S also comes out 0 below.
        If delc = 0 Then
            h = 0
        Else
            ' CInt makes the subtraction Integer arithmetic, so a negative difference is allowed.
            ' For (255,128,0) the hue is 60·128/255 = 30.1, which gives 30. Adding 360 and taking
            ' Mod 360 folds negative results into range: (255,0,128) gives -30.1 + 360 = 329.9,
            ' which gives 330.
            If max = Red Then
                h = (60 * ((CInt(Green) - Blue) / delc) + 360) Mod 360
            End If

            ' The three checks are independent, so when two channels tie for the maximum the later
            ' branch wins. For (255,255,0) the red and green formulas agree at 60. The green
            ' branch spans 60 to 180 and the blue branch 180 to 300.
            If max = Green Then
                h = 60 * ((CInt(Blue) - Red) / delc) + 120
            End If

            If max = Blue Then
                h = 60 * ((CInt(Red) - Green) / delc) + 240
            End If
        End If

        ' Convert.ToInt32 rounds half to even. A red-branch value just under 360 can round to 360,
        ' which RGBColorFromHSV treats like 0.
        Me._H = Convert.ToInt32(h)
        ' Black (max = 0) gets S = 0, which avoids dividing by zero. Otherwise S is
        ' 255·(max−min)/max truncated: (200,150,100) gives 255·100/200 = 127.5, which gives 127.
        If max = 0 Then
            Me._S = 0
        Else
            Me._S = Convert.ToInt32(Math.Truncate(CDbl(255 * (CDbl(max - min)) / max)))
        End If
    End Sub

    ''' <summary>
    ''' Uses the six-sector HSV formula with saturation and value on 0 to 255: hi picks the
    ''' 60-degree sector, f is the position inside it, and p, q and t are the low, falling and
    ''' rising levels. For hue 30, S 255 and V 255: hi is 0, f is 0.5, p is 0 and t = 127.5, which
    ''' rounds to 128, giving (255,128,0).
    ''' </summary>
    Private Function RGBColorFromHSV(hue As Integer, saturation As Integer, value As Integer) As Color
        ' Hue 360 gives sector 6 Mod 6 = 0, the same as hue 0. A negative hue gives a negative
        ' sector, because VB Mod keeps the dividend's sign; it matches no case and reaches the
        ' exception below.
        Dim hi As Integer = Convert.ToInt32(Math.Floor(CType(hue / 60, Double))) Mod 6
        Dim f As Double = ((CDbl(hue) / 60) - Math.Floor((CDbl(hue) / 60))) Mod 1
        Dim v As Integer = value
        Dim p As Integer = Convert.ToInt32(v * (255 - saturation) / 255)
        Dim q As Integer = Convert.ToInt32(v * (255 - f * saturation) / 255)
        Dim t As Integer = Convert.ToInt32(v * (255 - (1 - f) * saturation) / 255)

        Select Case hi
            Case 0
                Return Color.FromArgb(_Alpha, v, t, p)

            Case 1
                Return Color.FromArgb(_Alpha, q, v, p)

            Case 2
                Return Color.FromArgb(_Alpha, p, v, t)

            Case 3
                Return Color.FromArgb(_Alpha, p, q, v)

            Case 4
                Return Color.FromArgb(_Alpha, t, p, v)

            Case 5
                Return Color.FromArgb(_Alpha, v, p, q)
        End Select

        Throw New ArgumentOutOfRangeException("hue")
    End Function

    ''' <summary>
    ''' Turns a pointer position into the current color: the distance from the center sets
    ''' saturation, the angle from CalcDegrees sets hue, and value is fixed at 255. Positions
    ''' outside the radius change nothing. For radius 100 and a point 50 pixels out, S = 0.5·255 =
    ''' 127.5, which rounds to 128. Red, green and blue are refreshed, while _Alpha is kept.
    ''' </summary>
    Private Sub CalculateNewColor(x As Integer, y As Integer)
        Dim pt As Point = New Point(x, y)
        Dim dist As Double = Math.Sqrt(Math.Pow((CDbl(pt.Y - Me._circleCenter.Y)) / 1, 2) + Math.Pow((CDbl(pt.X - Me._circleCenter.X)) / 1, 2))
        ' Points exactly on the rim count as inside.
        If dist <= CDbl(_circleRadius) Then
            Me._ColorWheelBMP.SetPixel(pt.X, pt.Y, Me._ColorWheelBMP.GetPixel(pt.X, pt.Y))

            Dim deg As Integer = CalcDegrees(pt)
            ' CalcDegrees can round up to 360 for angles just short of a full turn, so folding 360
            ' to 0 keeps the hue within 0 to 359.
            If deg >= 360 Then
                deg = deg - 360
            End If

            Me._H = deg
            Me._S = Convert.ToInt32(dist / _circleRadius * 255)
            Me._V = 255

            _selectedColor = RGBColorFromHSV(Me._H, Me._S, Me._V)
            Me._Red = _selectedColor.R
            Me._Green = _selectedColor.G
            Me._Blue = _selectedColor.B
        End If
    End Sub

    Private Function CalcDegrees(pt As Point) As Integer
        ' Atan2 takes the horizontal offset first and the vertical offset second, both measured
        ' from the point to the center, and 180 minus the result in degrees lands in 0 to 360.
        ' Checked by direction: directly below the center gives 0, left gives 90, above gives 180
        ' and right gives 270.
        Dim deg As Integer = Convert.ToInt32(180 - 180 / Math.PI * Math.Atan2(Me._circleCenter.X - pt.X, Me._circleCenter.Y - pt.Y))
        Return deg
    End Function

    ''' <summary>
    ''' Handles the ARGB spinners: it rebuilds the color from the four values, derives HSV, pushes
    ''' HSV into its spinners and redraws the wheel so the center shows the new color.
    ''' Convert.ToByte rounds each decimal value and raises OverflowException outside 0 to 255.
    ''' </summary>
    Private Sub NumericUpDown_RGB_ValueChanged(sender As Object, e As EventArgs)
        Me._Alpha = Convert.ToByte(Me.nudA.Value)
        Me._Red = Convert.ToByte(Me.nudR.Value)
        Me._Green = Convert.ToByte(Me.nudG.Value)
        Me._Blue = Convert.ToByte(Me.nudB.Value)

        Me._selectedColor = Color.FromArgb(Me._Alpha, Me._Red, Me._Green, Me._Blue)

        GetHSVFromRGB(Me._Red, Me._Green, Me._Blue)

        Me.nudH.Value = _H
        Me.nudS.Value = _S
        Me.nudV.Value = _V

        ' The new bitmap's size is read from the old bitmap before the old one is disposed;
        ' reading Width or Height from a disposed Bitmap fails.
        Dim oldBMP As Bitmap = Me._ColorWheelBMP
        Me._ColorWheelBMP = New Bitmap(_ColorWheelBMP.Width, _ColorWheelBMP.Height)
        oldBMP.Dispose()
        Dim grFX As Graphics = Graphics.FromImage(_ColorWheelBMP)
        grFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The brush blends each of the 73 rim colors toward the selected color at the center.
        ' FillEllipse paints into the square from (0,0) whose side is twice the radius.
        Dim sgbFX As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(GetPoints(_circleRadius, _circleCenter))
        sgbFX.CenterColor = _selectedColor
        sgbFX.CenterPoint = _circleCenter
        sgbFX.SurroundColors = GetColors()

        grFX.FillEllipse(sgbFX, 0, 0, _circleRadius * 2, _circleRadius * 2)
        ' The brush and the Graphics object hold GDI+ resources and are disposed here, while the
        ' bitmap stays in _ColorWheelBMP until the next redraw replaces it.
        sgbFX.Dispose()
        grFX.Dispose()
        ' Invalidating both panels makes them repaint with the new wheel and the new selected
        ' color.
        Me.pnlColorCircle.Invalidate()
        Me.pnlSelectedColor.Invalidate()
    End Sub

    ''' <summary>
    ''' Mirrors the RGB handler for the hue, saturation and value spinners: it converts through
    ''' RGBColorFromHSV, keeping _Alpha, and redraws the wheel the same way. It updates the channel
    ''' fields but not the ARGB spinners.
    ''' </summary>
    Private Sub NumericUpDown_HSV_ValueChanged(sender As Object, e As EventArgs)
        Me._H = Convert.ToInt32(Me.nudH.Value)
        Me._S = Convert.ToInt32(Me.nudS.Value)
        Me._V = Convert.ToInt32(Me.nudV.Value)

        Me._selectedColor = RGBColorFromHSV(_H, _S, _V)
        Me._Red = _selectedColor.R
        Me._Green = _selectedColor.G
        Me._Blue = _selectedColor.B

        Dim oldBMP As Bitmap = Me._ColorWheelBMP
        Me._ColorWheelBMP = New Bitmap(_ColorWheelBMP.Width, _ColorWheelBMP.Height)
        oldBMP.Dispose()
        Dim grFX As Graphics = Graphics.FromImage(_ColorWheelBMP)
        grFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim sgbFX As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(GetPoints(_circleRadius, _circleCenter))
        sgbFX.CenterColor = _selectedColor
        sgbFX.CenterPoint = _circleCenter
        sgbFX.SurroundColors = GetColors()

        grFX.FillEllipse(sgbFX, 0, 0, _circleRadius * 2, _circleRadius * 2)
        sgbFX.Dispose()
        grFX.Dispose()
        Me.pnlColorCircle.Invalidate()
        Me.pnlSelectedColor.Invalidate()
    End Sub

    Private Sub CustomColorDialog_KeyUp(sender As Object, e As KeyEventArgs)
        ' Acting on KeyUp means that releasing Enter accepts the current _selectedColor and closes
        ' the form with OK.
        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Finishes a left-button pick. The cursor is restored in every case. The pick is committed
    ''' only when the release falls inside a rectangle at the origin sized like pnlColorCircle,
    ''' tested against e.Location in the sender's coordinates, and the wheel is the active source.
    ''' </summary>
    Private Sub CustomColorDialog_MouseUp(sender As Object, e As MouseEventArgs)
        Me.Cursor = Cursors.Default
        If New Rectangle(0, 0, Me.pnlColorCircle.Width, Me.pnlColorCircle.Height).Contains(e.Location) AndAlso e.Button = System.Windows.Forms.MouseButtons.Left AndAlso (_modificationSource = ColorModificationSource.ColorCircle OrElse _modificationSource = ColorModificationSource.None) Then
            CalculateNewColor(e.X, e.Y)
            Me.pnlColorCircle.Invalidate()

            _modificationSource = ColorModificationSource.None

            ' The picked values are copied first, so each spinner receives the value from this
            ' click even if a spinner change handler rewrites the fields between assignments.
            Dim pickedA As Byte = _Alpha, pickedR As Byte = _Red, pickedG As Byte = _Green, pickedB As Byte = _Blue
            Dim pickedH As Integer = _H, pickedS As Integer = _S, pickedV As Integer = _V
            Me.nudA.Value = pickedA
            Me.nudR.Value = pickedR
            Me.nudG.Value = pickedG
            Me.nudB.Value = pickedB
            Me.nudH.Value = pickedH
            Me.nudS.Value = pickedS
            Me.nudV.Value = pickedV
        End If
    End Sub

    ''' <summary>
    ''' Reusing the move handler lets a single left press pick a color at once, before any drag.
    ''' </summary>
    Private Sub CustomColorDialog_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Me.Cursor = Cursors.SizeAll
            CustomColorDialog_MouseMove(sender, e)
        End If
    End Sub

    Private Sub CustomColorDialog_MouseMove(sender As Object, e As MouseEventArgs)
        ' Tracks the color only while the left button is held inside the panel's bounds, so a drag
        ' updates the color continuously and MouseUp commits it.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso (New Rectangle(0, 0, Me.pnlColorCircle.Width, Me.pnlColorCircle.Height).Contains(e.Location) AndAlso (_modificationSource = ColorModificationSource.ColorCircle OrElse _modificationSource = ColorModificationSource.None)) Then
            CalculateNewColor(e.X, e.Y)
            Me.pnlColorCircle.Invalidate()
        End If
    End Sub

    ' *****************************************************************************************************************************
    '   PALETTE
    ' *****************************************************************************************************************************

    Private Sub GetPaletteDefaults()
        ' The three-argument Color.FromArgb makes every swatch fully opaque. The same method
        ' resets the palette for btnDefaultPalette_Click.
        Me.pnlCol1.BackColor = Color.FromArgb(255, 0, 0)
        Me.pnlCol2.BackColor = Color.FromArgb(0, 255, 0)
        Me.pnlCol3.BackColor = Color.FromArgb(0, 0, 255)
        Me.pnlCol4.BackColor = Color.FromArgb(255, 0, 255)
        Me.pnlCol5.BackColor = Color.FromArgb(0, 255, 255)
        Me.pnlCol6.BackColor = Color.FromArgb(255, 255, 0)
        Me.pnlCol7.BackColor = Color.FromArgb(128, 0, 0)
        Me.pnlCol8.BackColor = Color.FromArgb(0, 128, 0)
        Me.pnlCol9.BackColor = Color.FromArgb(0, 0, 128)
        Me.pnlCol10.BackColor = Color.FromArgb(128, 0, 128)
        Me.pnlCol11.BackColor = Color.FromArgb(0, 128, 128)
        Me.pnlCol12.BackColor = Color.FromArgb(128, 128, 0)
        Me.pnlCol13.BackColor = Color.FromArgb(95, 95, 95)
        Me.pnlCol14.BackColor = Color.FromArgb(255, 192, 192)
        Me.pnlCol15.BackColor = Color.FromArgb(255, 215, 166)
        Me.pnlCol16.BackColor = Color.FromArgb(255, 255, 192)
        Me.pnlCol17.BackColor = Color.FromArgb(192, 255, 192)
        Me.pnlCol18.BackColor = Color.FromArgb(204, 204, 255)
        Me.pnlCol19.BackColor = Color.FromArgb(227, 190, 255)
        Me.pnlCol20.BackColor = Color.FromArgb(255, 192, 255)
        Me.pnlCol21.BackColor = Color.FromArgb(0, 0, 0)
        Me.pnlCol22.BackColor = Color.FromArgb(255, 255, 255)
    End Sub

    ''' <summary>
    ''' Fills the palette and switches the named-color combo to fixed-height owner drawing, so
    ''' cmbSysColors_DrawItem paints each entry. It also limits the combo to list choices, flattens
    ''' the eyedropper button and gives OK the initial focus.
    ''' </summary>
    Private Sub CustomColorDialog_Load(sender As Object, e As EventArgs)
        GetPaletteDefaults()
        Me.pnlPalette.BorderStyle = BorderStyle.FixedSingle
        Me.cmbSysColors.DrawMode = DrawMode.OwnerDrawFixed
        Me.cmbSysColors.DropDownStyle = ComboBoxStyle.DropDownList
        Me.lblPalette.Text = ""
        Me.btnEyeDropper.FlatAppearance.BorderSize = 0
        Me.btnEyeDropper.BackColor = Color.Transparent
        Me.btnOK.Select()
    End Sub

    Private Sub cmbSysColors_DrawItem(sender As Object, e As DrawItemEventArgs)
        Dim index As Integer = e.Index

        ' Index is -1 when there is no item to draw, such as in an empty list, so drawing stops.
        If index < 0 Then
            Return
        End If

        ' Each item string is treated as a color name. The text is drawn 30 pixels in, and a 20 by
        ' 15 swatch of that color sits 5 pixels in and 3 pixels down.
        Dim itemColor As Color = Color.FromName(cmbSysColors.Items(index).ToString())
        Dim rect As New Rectangle(e.Bounds.X + 30, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        Using textBrush As New SolidBrush(cmbSysColors.ForeColor)
            e.Graphics.DrawString(CStr(cmbSysColors.Items(e.Index)), cmbSysColors.Font, textBrush, rect.X, rect.Y)
        End Using

        Dim rectColorSample As New Rectangle(e.Bounds.X + 5, e.Bounds.Y + 3, 20, 15)
        Using sampleBrush As New SolidBrush(itemColor)
            e.Graphics.FillRectangle(sampleBrush, rectColorSample)
        End Using
    End Sub

    Private Sub cmbSysColors_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Only the color comes from the chosen name; the channel and HSV fields, the spinners and
        ' the wheel keep their previous values.
        Me._selectedColor = Color.FromName(Me.cmbSysColors.SelectedItem.ToString())
        Me.pnlSelectedColor.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds the name of each KnownColor that is not a system color, so entries such as Red are kept
    ''' and user-interface entries such as ControlText are skipped. DrawItem and
    ''' SelectedIndexChanged turn these names back into colors with Color.FromName.
    ''' </summary>
    Private Sub GetKnownColorList()
        For Each c As System.Drawing.KnownColor In [Enum].GetValues(GetType(KnownColor))
            Dim knowColor = Color.FromKnownColor(c)
            If Not knowColor.IsSystemColor Then
                Me.cmbSysColors.Items.Add(c.ToString)
                Me.cmbSysColors.ForeColor = Color.WhiteSmoke
            End If
        Next
    End Sub

    Private Sub SelectColorFromPalette(sender As Object, e As MouseEventArgs)
        ' Serves as the shared mouse handler for the swatches, so the sender must be a Panel or
        ' DirectCast raises InvalidCastException. Like the combo handler, it sets only
        ' _selectedColor.
        Dim pnlCol As Panel = DirectCast(sender, Panel)
        Me._selectedColor = pnlCol.BackColor
        Me.pnlSelectedColor.Invalidate()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnEyeDropper_MouseEnter(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnEyeDropper_MouseLeave(sender As Object, e As EventArgs)

    End Sub

    Private _zoomBMP As Bitmap
    Private _eyeDropperColor As Color
    Private _usingEyeDropper As Boolean

    Private Sub btnEyeDropper_MouseMove(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub btnEyeDropper_MouseDown(sender As Object, e As MouseEventArgs)
        _usingEyeDropper = True
    End Sub

    Private Sub btnEyeDropper_MouseUp(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub btnImportPalette_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnExportPalette_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnDefaultPalette_Click(sender As Object, e As EventArgs)
        ' Restores the 22 swatch colors, then invalidates the palette container so it repaints.
        GetPaletteDefaults()
        Me.pnlPalette.Invalidate()
    End Sub
End Class
