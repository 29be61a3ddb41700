' Lets the user pick a colour through linked RGB and HSV spin boxes and trackbars, a named-colour
' list and a 22-swatch palette that can be reset, imported or exported. The working colour lives
' in the _Red/_Green/_Blue and _H/_S/_V fields. Every input handler writes the field it owns and
' converts to the other model through GetHSVFromRGB or RGBColorFromHSV. It then calls
' UpdateDisplay to push all six values back into the controls. The _updating flag stops those
' programmatic writes from re-entering the handlers. SelectedColor is the result: it is set in the
' constructor, by the named-colour list and by the OK button.
Option Explicit On
Option Strict On

Imports System.Drawing

Public Class frmCustomColorDialog

    ''' <summary>
    ''' Committed result colour. Slider and spin-box edits change only the working fields until OK
    ''' rebuilds this from _Red/_Green/_Blue.
    ''' </summary>
    Private _selectedColor As Color

    ''' <summary>
    ''' Pixels per unit of each trackbar's scale, computed in Load from the trackbar widths.
    ''' </summary>
    Private _RGBFactor As Double
    Private _HFactor As Double
    Private _SVFactor As Double

    ''' <summary>
    ''' Working colour in RGB, kept in sync with _H/_S/_V after every edit.
    ''' </summary>
    Private _Red As Byte
    Private _Green As Byte
    Private _Blue As Byte

    ''' <summary>
    ''' Working colour in HSV: hue 0..359 as produced by GetHSVFromRGB, saturation and value 0..100.
    ''' </summary>
    Private _H As Integer
    Private _S As Integer
    Private _V As Integer

    ''' <summary>
    ''' Re-entrancy guard. Setting a control's Value raises its ValueChanged event, so while this is
    ''' True the handlers and UpdateDisplay return at once.
    ''' </summary>
    Private _updating As Boolean

    Public Property SelectedColor() As Color
        Get
            Return _selectedColor
        End Get
        Set(ByVal value As Color)
            ' Assigning an equal colour leaves the field as it is.
            If (value.Equals(_selectedColor)) Then Return
            _selectedColor = value
        End Set
    End Property

    ''' <summary>
    ''' Only the fields are filled here; the controls are loaded in the form's Load handler once the
    ''' form exists.
    ''' </summary>
    Public Sub New(ByVal initialColor As Color)
        MyBase.New()

        Me.InitializeComponent()
        Me.TopMost = True
        _selectedColor = initialColor

        _Red = _selectedColor.R
        _Green = _selectedColor.G
        _Blue = _selectedColor.B

        ' Derives _H/_S/_V from the initial colour so both models agree before Load displays them.
        GetHSVFromRGB(_Red, _Green, _Blue)
    End Sub

    ''' <summary>
    ''' Displays the current RGB and HSV values.
    ''' </summary>
    Private Sub UpdateDisplay()

        ' Returns if a display update is already running, because the Value writes below fire
        ' ValueChanged on every control.
        If (_updating = True) Then Return
        _updating = True

        ' A value outside a control's Minimum..Maximum throws here and is shown in a message box.
        ' Execution then still reaches the reset of _updating below the Try block.
        Try

            ' set the sample color
            Me.pnlSelectedColor.BackColor = Color.FromArgb(CInt(_Red), CInt(_Green), CInt(Me._Blue))

            ' update the numeric up/down controls
            Me.nudR.Value = _Red
            ' Byte values widen to Decimal for the NumericUpDown, so no conversion call is needed.
            Me.nudG.Value = _Green
            Me.nudB.Value = _Blue
            Me.nudH.Value = _H
            Me.nudS.Value = _S
            Me.nudV.Value = _V

            ' update the trackbars
            Me.tbR.Value = CInt(_Red)
            Me.tbG.Value = CInt(_Green)
            Me.tbB.Value = CInt(_Blue)
            Me.tbH.Value = _H
            Me.tbS.Value = _S
            Me.tbV.Value = _V

        Catch ex As Exception
            MsgBox("SetColor():" & ControlChars.CrLf & ex.ToString)
        End Try
        _updating = False
    End Sub

#Region "RGB/HSV Events"

    ''' <summary>
    ''' Shared handler for the three RGB spin boxes. Select Case True runs the first branch whose
    ''' comparison is true, which identifies which control raised the event.
    ''' </summary>
    Private Sub NumericUpDown_RGB_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudR.ValueChanged, nudG.ValueChanged, nudB.ValueChanged
        ' Ignores the events raised while UpdateDisplay or Load write to the controls.
        If (_updating = True) Then Return

        Select Case True
            Case sender Is Me.nudR
                ' CByte throws OverflowException for values above 255, so the spin box range must
                ' stay within 0..255.
                _Red = CByte(Me.nudR.Value)

            Case sender Is Me.nudG
                _Green = CByte(Me.nudG.Value)

            Case sender Is Me.nudB
                _Blue = CByte(Me.nudB.Value)
        End Select

        ' Recomputes HSV from the edited RGB, then refreshes every control, including the one just
        ' edited.
        GetHSVFromRGB(_Red, _Green, _Blue)
        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' HSV counterpart of the RGB handler: the edited component is stored and RGB is derived from
    ''' all three HSV values.
    ''' </summary>
    Private Sub NumericUpDown_HSV_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudH.ValueChanged, nudS.ValueChanged, nudV.ValueChanged
        If (_updating = True) Then Return

        Select Case True
            Case sender Is Me.nudH
                _H = CInt(Me.nudH.Value)

            Case sender Is Me.nudS
                _S = CInt(Me.nudS.Value)

            Case sender Is Me.nudV
                _V = CInt(Me.nudV.Value)
        End Select

        ' Converts back to RGB so the sample panel and the RGB controls follow the HSV edit.
        Dim c As Color = RGBColorFromHSV(_H, _S, _V)
        _Red = c.R
        _Green = c.G
        _Blue = c.B
        c = Nothing

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Trackbar version of the RGB spin-box handler, with the same write, convert and redisplay
    ''' sequence.
    ''' </summary>
    Private Sub tbR_RGB(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbG.ValueChanged, tbB.ValueChanged, tbR.ValueChanged
        If (_updating = True) Then Return

        Select Case True
            Case sender Is Me.tbR
                _Red = CByte(Me.tbR.Value)

            Case sender Is Me.tbG
                _Green = CByte(Me.tbG.Value)

            Case sender Is Me.tbB
                _Blue = CByte(Me.tbB.Value)
        End Select

        GetHSVFromRGB(_Red, _Green, _Blue)
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Trackbar version of the HSV spin-box handler. Trackbar values are already Integer, so no
    ''' conversion is needed.
    ''' </summary>
    Private Sub tbR_HSV(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbH.ValueChanged, tbS.ValueChanged, tbV.ValueChanged
        If (_updating = True) Then Return

        Select Case True
            Case sender Is Me.tbH
                _H = Me.tbH.Value

            Case sender Is Me.tbS
                _S = Me.tbS.Value

            Case sender Is Me.tbV
                _V = Me.tbV.Value
        End Select

        Dim c As Color = RGBColorFromHSV(_H, _S, _V)
        _Red = c.R
        _Green = c.G
        _Blue = c.B
        c = Nothing

        UpdateDisplay()
    End Sub

#End Region

    ''' <summary>
    ''' Fills the 22 swatches pnlCol1..pnlCol22 with the built-in palette. It runs on Load and from
    ''' the default-palette button.
    ''' </summary>
    Private Sub GetPaletteDefaults()
        Me.pnlCol1.BackColor = Color.FromArgb(0, 0, 0)          ' black
        Me.pnlCol2.BackColor = Color.FromArgb(64, 64, 64)       ' dark gray
        Me.pnlCol3.BackColor = Color.FromArgb(255, 0, 0)        ' red
        Me.pnlCol4.BackColor = Color.FromArgb(255, 106, 0)      ' orange-red
        Me.pnlCol5.BackColor = Color.FromArgb(76, 255, 0)
        Me.pnlCol6.BackColor = Color.FromArgb(0, 255, 144)      ' light green
        Me.pnlCol7.BackColor = Color.FromArgb(0, 106, 179)      ' middle blue
        Me.pnlCol8.BackColor = Color.FromArgb(0, 38, 255)       ' violet blue
        Me.pnlCol9.BackColor = Color.FromArgb(72, 0, 255)
        Me.pnlCol10.BackColor = Color.FromArgb(178, 0, 255)
        Me.pnlCol11.BackColor = Color.FromArgb(255, 0, 110)     ' light red
        Me.pnlCol12.BackColor = Color.FromArgb(255, 255, 255)   ' white
        Me.pnlCol13.BackColor = Color.FromArgb(128, 128, 128)   ' gray
        Me.pnlCol14.BackColor = Color.FromArgb(127, 0, 0)       ' dark red
        Me.pnlCol15.BackColor = Color.FromArgb(127, 51, 0)      ' dark orange-red
        Me.pnlCol16.BackColor = Color.FromArgb(38, 127, 0)      ' green
        Me.pnlCol17.BackColor = Color.FromArgb(0, 127, 70)
        Me.pnlCol18.BackColor = Color.FromArgb(0, 74, 127)      ' dark middle blue
        Me.pnlCol19.BackColor = Color.FromArgb(0, 19, 127)      ' dark violet blue
        Me.pnlCol20.BackColor = Color.FromArgb(33, 0, 127)
        Me.pnlCol21.BackColor = Color.FromArgb(87, 0, 127)
        Me.pnlCol22.BackColor = Color.FromArgb(127, 0, 55)
    End Sub

    ''' <summary>
    ''' Escape closes the form. Other keys are marked unhandled so that normal processing continues.
    ''' </summary>
    Private Sub frmCustomColorDialog_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

#Region "Form Load"

    Private Sub CustomColorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Centres the form inside the desktop rectangle held in the ModGlobal glb_Desktop* values.
        ' For example, X=0, W=800 and a 400-pixel-wide form give a left edge of 200.
        Me.Location = New Point(ModGlobal.glb_DesktopX + CInt((ModGlobal.glb_DesktopW - Me.Width) / 2), _
                 ModGlobal.glb_DesktopY + CInt((ModGlobal.glb_DesktopH - Me.Height) / 2))

        ' The divisors match each scale's top value: 255 for RGB, 359 for hue and 100 for
        ' saturation and value.
        Me._RGBFactor = tbR.Width / 255
        Me._HFactor = tbH.Width / 359
        Me._SVFactor = tbS.Width / 100

        ' sets the selected color sample to the original color
        Me.pnlSelectedColor.BackColor = Me._selectedColor

        ' On screens 240 pixels tall or less the border is removed, which leaves more room for the
        ' controls.
        If Screen.PrimaryScreen.Bounds.Height <= 240 Then Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

        ' Suppresses the handlers while the spin boxes, palette and list are filled. Otherwise
        ' each write would trigger conversions from partly loaded values.
        _updating = True

        ' update the numeric up/down controls
        Me.nudR.Value = Me._Red
        Me.nudG.Value = Me._Green
        Me.nudB.Value = Me._Blue
        Me.nudH.Value = Me._H
        Me.nudS.Value = Me._S
        Me.nudV.Value = Me._V

        ' controls auf palette setzen
        Me.GetPaletteDefaults()

        ' known colors auflisten
        Me.GetKnownColorList()

        ' The guard is cleared before UpdateDisplay because UpdateDisplay returns at once while
        ' _updating is True.
        _updating = False


        Me.UpdateDisplay()
        [Global].SetIcon(Me)
        ' Each Panel directly inside pnlPalette gets the mouse handler, so the swatches react to
        ' left and right clicks.
        For Each ctrl As Control In Me.pnlPalette.Controls
            If TypeOf ctrl Is Panel Then
                AddHandler ctrl.MouseDown, AddressOf SelectColorFromPalette
            End If
        Next

    End Sub

    ''' <summary>
    ''' Picking a named colour sets both the committed colour and the working RGB, then derives HSV
    ''' and refreshes the controls.
    ''' </summary>
    Private Sub cmbSysColors_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSysColors.SelectedIndexChanged
        Try
            If Me.cmbSysColors.SelectedItem IsNot Nothing Then
                ' The list holds boxed Color values, so the type is checked before unboxing.
                If TypeOf Me.cmbSysColors.SelectedItem Is Color Then
                    Dim colorItem As Color = CType(Me.cmbSysColors.SelectedItem, Color)
                    Me._selectedColor = colorItem
                    Me._Red = colorItem.R
                    Me._Green = colorItem.G
                    Me._Blue = colorItem.B
                    Me.GetHSVFromRGB(_Red, _Green, _Blue)
                    Me.UpdateDisplay()
                    colorItem = Nothing
                End If
            End If
        Catch ex As Exception
            MsgBox("cmbSysColors_SelectedIndexChanged:" & ControlChars.CrLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the named Color values to cmbSysColors in a fixed order. The colour handler below
    ''' depends on the items being Color values, not strings.
    ''' </summary>
    Private Sub GetKnownColorList()
        Try
            With cmbSysColors.Items
                .Add(Color.AliceBlue)
                .Add(Color.AntiqueWhite)
                .Add(Color.Aqua)
                .Add(Color.Aquamarine)
                .Add(Color.Azure)
                .Add(Color.Azure)
                .Add(Color.Beige)
                .Add(Color.Bisque)
                .Add(Color.Black)
                .Add(Color.BlanchedAlmond)
                .Add(Color.Blue)
                .Add(Color.BlueViolet)
                .Add(Color.Brown)
                .Add(Color.BurlyWood)
                .Add(Color.CadetBlue)
                .Add(Color.Chartreuse)
                .Add(Color.Chocolate)
                .Add(Color.Coral)
                .Add(Color.CornflowerBlue)
                .Add(Color.Cornsilk)
                .Add(Color.Crimson)
                .Add(Color.Cyan)
                .Add(Color.Cyan)
                .Add(Color.DarkBlue)
                .Add(Color.DarkCyan)
                .Add(Color.DarkGoldenrod)
                .Add(Color.DarkGray)
                .Add(Color.DarkGreen)
                .Add(Color.DarkKhaki)
                .Add(Color.DarkMagenta)
                .Add(Color.DarkOliveGreen)
                .Add(Color.DarkOrange)
                .Add(Color.DarkOrchid)
                .Add(Color.DarkRed)
                .Add(Color.DarkSalmon)
                .Add(Color.DarkSeaGreen)
                .Add(Color.DarkSlateBlue)
                .Add(Color.DarkSlateGray)
                .Add(Color.DarkTurquoise)
                .Add(Color.DarkViolet)
                .Add(Color.DeepPink)
                .Add(Color.DeepSkyBlue)
                .Add(Color.DimGray)
                .Add(Color.DodgerBlue)
                .Add(Color.Firebrick)
                .Add(Color.FloralWhite)
                .Add(Color.ForestGreen)
                .Add(Color.Fuchsia)
                .Add(Color.Gainsboro)
                .Add(Color.GhostWhite)
                .Add(Color.Gold)
                .Add(Color.Goldenrod)
                .Add(Color.Gray)
                .Add(Color.Green)
                .Add(Color.GreenYellow)
                .Add(Color.Honeydew)
                .Add(Color.HotPink)
                .Add(Color.IndianRed)
                .Add(Color.Indigo)
                .Add(Color.Ivory)
                .Add(Color.Khaki)
                .Add(Color.Lavender)
                .Add(Color.LavenderBlush)
                .Add(Color.LawnGreen)
                .Add(Color.LemonChiffon)
                .Add(Color.LightBlue)
                .Add(Color.LightCoral)
                .Add(Color.LightCyan)
                .Add(Color.LightGoldenrodYellow)
                .Add(Color.LightGray)
                .Add(Color.LightGreen)
                .Add(Color.LightPink)
                .Add(Color.LightSalmon)
                .Add(Color.LightSeaGreen)
                .Add(Color.LightSkyBlue)
                .Add(Color.LightSlateGray)
                .Add(Color.LightSteelBlue)
                .Add(Color.LightYellow)
                .Add(Color.Lime)
                .Add(Color.LimeGreen)
                .Add(Color.Linen)
                .Add(Color.Magenta)
                .Add(Color.Maroon)
                .Add(Color.MediumAquamarine)
                .Add(Color.MediumBlue)
                .Add(Color.MediumOrchid)
                .Add(Color.MediumPurple)
                .Add(Color.MediumSeaGreen)
                .Add(Color.MediumSlateBlue)
                .Add(Color.MediumSpringGreen)
                .Add(Color.MediumTurquoise)
                .Add(Color.MediumVioletRed)
                .Add(Color.MidnightBlue)
                .Add(Color.MintCream)
                .Add(Color.MistyRose)
                .Add(Color.Moccasin)
                .Add(Color.NavajoWhite)
                .Add(Color.Navy)
                .Add(Color.OldLace)
                .Add(Color.Olive)
                .Add(Color.OliveDrab)
                .Add(Color.Orange)
                .Add(Color.OrangeRed)
                .Add(Color.Orchid)
                .Add(Color.PaleGoldenrod)
                .Add(Color.PaleGreen)
                .Add(Color.PaleTurquoise)
                .Add(Color.PaleVioletRed)
                .Add(Color.PapayaWhip)
                .Add(Color.PeachPuff)
                .Add(Color.Peru)
                .Add(Color.Pink)
                .Add(Color.Plum)
                .Add(Color.PowderBlue)
                .Add(Color.Purple)
                .Add(Color.Red)
                .Add(Color.RosyBrown)
                .Add(Color.RoyalBlue)
                .Add(Color.SaddleBrown)
                .Add(Color.Salmon)
                .Add(Color.SandyBrown)
                .Add(Color.SeaGreen)
                .Add(Color.SeaShell)
                .Add(Color.Sienna)
                .Add(Color.Silver)
                .Add(Color.SkyBlue)
                .Add(Color.SlateBlue)
                .Add(Color.SlateGray)
                .Add(Color.Snow)
                .Add(Color.SpringGreen)
                .Add(Color.SteelBlue)
                .Add(Color.Tan)
                .Add(Color.Teal)
                .Add(Color.Thistle)
                .Add(Color.Tomato)
                .Add(Color.Turquoise)
                .Add(Color.Violet)
                .Add(Color.Wheat)
                .Add(Color.White)
                .Add(Color.WhiteSmoke)
                .Add(Color.Yellow)
                .Add(Color.YellowGreen)
            End With
        Catch ex As Exception
            MsgBox("GetSystemColorList:" & ControlChars.CrLf & ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Swatch mouse handler. Left click loads the swatch into the working colour. Right click
    ''' stores _selectedColor into the swatch, and that value changes only on construction, list
    ''' selection or OK, not on slider or spin-box edits.
    ''' </summary>
    Private Sub SelectColorFromPalette(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pnlCurCol As Panel
        Try
            ' Senders that are not Panels are ignored, so the handler can only act on swatches.
            If TypeOf sender Is Panel Then
                pnlCurCol = CType(sender, Panel)
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left
                        Me.pnlSelectedColor.BackColor = pnlCurCol.BackColor
                        Dim c As Color = pnlCurCol.BackColor
                        Me._Red = c.R
                        Me._Green = c.G
                        Me._Blue = c.B
                        Me.GetHSVFromRGB(_Red, _Green, _Blue)
                        Me.UpdateDisplay()
                    Case Windows.Forms.MouseButtons.Right
                        pnlCurCol.BackColor = Me._selectedColor
                End Select
                pnlCurCol = Nothing
            End If
        Catch ex As Exception
            MsgBox("SelectColorFromPalette:" & ControlChars.CrLf & ex.ToString)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Commits the working RGB as an opaque colour; FromArgb with three arguments sets alpha to
        ' 255.
        Me._selectedColor = Color.FromArgb(CInt(Me._Red), CInt(Me._Green), CInt(Me._Blue))
    End Sub

    ''' <summary>
    ''' Copies an imported palette onto the swatches in order: entry i goes to the panel named
    ''' pnlCol(i+1), compared without regard to case.
    ''' </summary>
    Private Sub btnImportPalette_Click(sender As Object, e As EventArgs) Handles btnImportPalette.Click
        Dim myImportForm As New frmColorPaletteManager(ColorPaletteAction.Import)
        Dim myPalette() As Color
        Dim iMax, i As Integer
        Dim curCtrl As Control
        Dim curPanel As Panel

        If myImportForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            myPalette = myImportForm.GetPalette
            If myPalette IsNot Nothing AndAlso myPalette.Length > 0 Then
                ' At most 22 entries are used. A 10-colour palette gives iMax 9, so
                ' pnlCol1..pnlCol10 change and pnlCol11..pnlCol22 keep their colours.
                iMax = 21
                If myPalette.Length - 1 < iMax Then iMax = myPalette.Length - 1
                For i = 0 To iMax
                    For Each curCtrl In Me.pnlPalette.Controls
                        If TypeOf curCtrl Is Panel Then
                            curPanel = CType(curCtrl, Panel)
                            If String.Compare(curPanel.Name, "pnlCol" & (i + 1).ToString, True) = 0 Then
                                curPanel.BackColor = myPalette(i)
                            End If
                            curPanel = Nothing
                        End If
                    Next
                Next
            End If
        End If
        ' The manager form is disposed after the dialog closes, whatever its result.
        myImportForm.Dispose()
        myImportForm = Nothing
    End Sub

    ''' <summary>
    ''' Collects the 22 swatch colours in pnlCol1..pnlCol22 order and passes them to the palette
    ''' manager to save, but only if its dialog returns OK.
    ''' </summary>
    Private Sub btnExportPalette_Click(sender As Object, e As EventArgs) Handles btnExportPalette.Click
        Dim myExportForm As New frmColorPaletteManager(ColorPaletteAction.Export)
        Dim myPalette() As Color
        Dim i As Integer
        Dim curCtrl As Control
        Dim curPanel As Panel

        If myExportForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' ReDim with upper bound 21 gives 22 slots, one per swatch. A slot whose panel is not
            ' found keeps the default Color value.
            ReDim myPalette(21)
            For i = 0 To 21
                For Each curCtrl In Me.pnlPalette.Controls
                    If TypeOf curCtrl Is Panel Then
                        curPanel = CType(curCtrl, Panel)
                        If String.Compare(curPanel.Name, "pnlCol" & (i + 1).ToString, True) = 0 Then
                            myPalette(i) = curPanel.BackColor
                        End If
                        curPanel = Nothing
                    End If
                Next
            Next
            myExportForm.SavePalette(myPalette)
            myPalette = Nothing
        End If
        myExportForm.Dispose()
        myExportForm = Nothing
    End Sub

    Private Sub btnDefaultPalette_Click(sender As Object, e As EventArgs) Handles btnDefaultPalette.Click
        Me.GetPaletteDefaults()
    End Sub

#Region "Color and HSV Conversion"

    ''' <summary>
    ''' Standard RGB to HSV conversion, using Decimal arithmetic so the channel fractions avoid
    ''' binary rounding. The result goes into _H/_S/_V instead of being returned. Example:
    ''' (255,128,0) gives r=1, g≈0.502, b=0 and diff=1, so S=100, V=100 and hue=0.502*60≈30.1, which
    ''' rounds to H=30.
    ''' </summary>
    Private Sub GetHSVFromRGB(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte)

        Dim _r As Decimal = CDec(Red) / 255
        Dim _g As Decimal = CDec(Green) / 255
        Dim _b As Decimal = CDec(Blue) / 255

        'min/max values for calulations
        Dim min As Decimal = Math.Min(Math.Min(_r, _g), _b)
        Dim max As Decimal = Math.Max(Math.Max(_r, _g), _b)

        'value is equal to the max RGB value
        Dim valValue As Decimal = max

        'Saturation = difference between low and high value of RBG 
        '/ avg of the whole range
        Dim diff As Decimal = max - min
        Dim satValue As Decimal

        'hue calculated based on which part of the RGB range Is highest
        Dim hueValue As Decimal
        ' Black (max 0) and greys (diff 0) have no defined hue, so hue and saturation are both set
        ' to 0.
        If max = 0 Or diff = 0 Then
            satValue = 0
            hueValue = 0
        Else
            satValue = diff / max
            ' Hue sector depends on the largest channel: red gives -1..1, green gives 1..3 and
            ' blue gives 3..5, in units of 60 degrees.
            If (_r = max) Then
                hueValue = (_g - _b) / diff
            ElseIf (_g = max) Then
                hueValue = 2 + (_b - _r) / diff
            Else
                hueValue = 4 + (_r - _g) / diff
            End If
        End If

        hueValue *= 60
        ' A negative result from the red branch is wrapped into range. For example, (255,0,128)
        ' gives about -30.1, which becomes about 329.9.
        If hueValue < 0 Then hueValue += 360

        ' CInt rounds half to even, and a hue such as 359.6 rounds to 360. The Mod keeps H within
        ' 0..359 by turning that into 0.
        Me._H = CInt(hueValue) Mod 360
        Me._S = CInt(satValue * 100)
        Me._V = CInt(valValue * 100)

    End Sub

    ''' <summary>
    ''' Standard HSV to RGB conversion. It expects hue 0..359 and saturation and value 0..100, and
    ''' returns an opaque colour.
    ''' </summary>
    Private Function RGBColorFromHSV(ByVal hue As Integer, ByVal saturation As Integer, ByVal value As Integer) As Color

        'convert all values to percentages kept in decimals
        Dim hDec As Decimal = CDec(hue)
        Dim sDec As Decimal = CDec(saturation) / 100
        Dim vDec As Decimal = CDec(value) / 100

        Dim r As Decimal
        Dim g As Decimal
        Dim b As Decimal

        ' With zero saturation the hue is ignored and all three channels equal the value.
        If sDec = 0 Then
            'color is a shade of gray
            r = vDec
            g = vDec
            b = vDec
        Else
            'raw color
            Dim h As Decimal = hDec / 60
            ' i is the 60-degree sector (0..5 for hue 0..359) and f is the fraction within it. p,
            ' q and t are the falling and rising channel levels in that sector.
            Dim i As Integer = CInt(Math.Floor(CDbl(h)))
            Dim f As Decimal = h - i
            Dim p As Decimal = vDec * (1 - sDec)
            Dim q As Decimal = vDec * (1 - sDec * f)
            Dim t As Decimal = vDec * (1 - sDec * (1 - f))

            ' Each sector fixes one channel at the value and one at p, and moves the third through
            ' q or t. Example: hue 30, S 100, V 100 gives i=0, f=0.5, p=0 and t=0.5, so r=1, g=0.5
            ' and b=0.
            Select Case i
                Case 0
                    r = vDec
                    g = t
                    b = p
                Case 1
                    r = q
                    g = vDec
                    b = p
                Case 2
                    r = p
                    g = vDec
                    b = t
                Case 3
                    r = p
                    g = q
                    b = vDec
                Case 4
                    r = t
                    g = p
                    b = vDec
                Case 5
                    r = vDec
                    g = p
                    b = q
            End Select
        End If

        ' Convert.ToInt32 rounds half to even, so 0.5*255=127.5 becomes 128. (30,100,100)
        ' therefore maps back to (255,128,0).
        Dim returnValue As Color = Color.FromArgb(Convert.ToInt32(r * 255), Convert.ToInt32(g * 255), Convert.ToInt32(b * 255))
        Return returnValue

    End Function

#End Region


    ''' <summary>
    ''' Malt drei Trennlinien
    ''' </summary>
    Private Sub frmCustomColorDialog_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The pen is declared outside the Try so the Finally block can dispose it even if drawing
        ' fails.
        Dim myPen As System.Drawing.Pen = Nothing
        Try
            myPen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(192, 192, 192))
            'Left, Top, Right, Bottom
            e.Graphics.DrawLine(myPen, lblRGB.Right + 5, CInt(lblRGB.Top + lblRGB.Height / 2), Me.nudR.Right, CInt(lblRGB.Top + lblRGB.Height / 2))
            e.Graphics.DrawLine(myPen, lblHSV.Right + 5, CInt(lblHSV.Top + lblHSV.Height / 2), Me.nudH.Right, CInt(lblHSV.Top + lblHSV.Height / 2))
            e.Graphics.DrawLine(myPen, lblPalette.Right + 5, CInt(lblPalette.Top + lblPalette.Height / 2), Me.pnlPalette.Right, CInt(lblPalette.Top + lblPalette.Height / 2))
        Catch ex As Exception
        Finally
            If myPen IsNot Nothing Then
                'Pen verwerfen
                myPen.Dispose()
                myPen = Nothing
            End If
        End Try
    End Sub

End Class
