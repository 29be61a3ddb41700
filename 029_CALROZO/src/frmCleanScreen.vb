' Init runs on Load and prepares the cleaning screen. It scales the cleaning picture to fit half
' the primary screen's working area, picks a position and grows the font until the text fills a
' fifth of the picture height. It then starts a one-second timer. Each tick lowers the countdown
' and repaints, and at zero the form closes, as it also does when Ctrl is released.
' OnPaintBackground chooses the back colour on every paint, and OnPaint draws from the fields Init
' sets, so Init has to run before the first paint.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

''' <summary>
''' Full-screen cleaning form that takes its picture, text, colour and mode from CALROZO_Screen and
''' closes after the given seconds or when Ctrl is released.
''' </summary>
Public Class frmCleanScreen

#Region "Member-Deklarationen"
    ''' <summary>
    ''' The values are 0 to 3 in this order, and OnPaint tests them with Mod 2, so TopRight (1) and
    ''' BottomLeft (3) draw right-aligned text near the right edge.
    ''' </summary>
    Private Enum picPosition
        TopLeft
        TopRight
        BottomRight
        BottomLeft

    End Enum

    Private _cleanImgPosition As picPosition
    Private _countdown As Integer
    Private _imgWidth As Integer
    Private _imgHeight As Integer
    Private _fontHeight As Integer
    Private _tickCount As Integer
    Private _whiteBackground As Boolean
#End Region

    Public Sub New(ByVal seconds As Short)
        MyBase.New()
        InitializeComponent()
        ' The count is in timer ticks of 1000 ms, so 5 closes after about five seconds, and 0 or
        ' less closes on the first tick.
        _countdown = seconds
    End Sub

    Private Sub tmrCountdown_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCountdown.Tick
        _countdown = _countdown - 1
        If _countdown <= 0 Then
            CloseWindow()
        End If
        Me.Invalidate()
    End Sub

    Private Sub frmCleanScreen_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.ControlKey Then
            CloseWindow()
        End If
    End Sub

    Private Sub frmCleanScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Mode 1 gives dark grey, mode 2 the configured colour, and any other value white. The
        ' colour is set before the base call so the base fills the background with it.
        If CALROZO_Screen.CleanScreenModus = 1 Then
            Me.BackColor = Color.DarkGray
        ElseIf CALROZO_Screen.CleanScreenModus = 2 Then
            Me.BackColor = CALROZO_Screen.CleanScreenColor
        Else
            Me.BackColor = Color.White
        End If
        MyBase.OnPaintBackground(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim destX As Integer
        Dim destY As Integer
        Dim srcRec, destRec As Rectangle

        ' All four cases share the same destY and differ only in destX. Example: with a 1920x1040
        ' working area and a 693x520 picture, the left cases use x = 693, the right cases x = 1920
        ' - 1386 = 534, and y = (520 + fontHeight) \ 2.
        Select Case _cleanImgPosition
            Case picPosition.TopLeft
                destX = _imgWidth
                destY = ((Screen.PrimaryScreen.WorkingArea.Height - _imgHeight + _fontHeight) \ 2)
            Case picPosition.TopRight
                destX = Screen.PrimaryScreen.WorkingArea.Width - (_imgWidth * 2)
                destY = ((Screen.PrimaryScreen.WorkingArea.Height - _imgHeight + _fontHeight) \ 2)
            Case picPosition.BottomLeft
                destX = _imgWidth
                destY = ((Screen.PrimaryScreen.WorkingArea.Height - _imgHeight + _fontHeight) \ 2)
            Case picPosition.BottomRight
                destX = Screen.PrimaryScreen.WorkingArea.Width - (_imgWidth * 2)
                destY = ((Screen.PrimaryScreen.WorkingArea.Height - _imgHeight + _fontHeight) \ 2)
        End Select

        srcRec = New Rectangle(0, 0, CALROZO_Screen.CleanScreenImage.Width, CALROZO_Screen.CleanScreenImage.Height)
        destRec = New Rectangle(destX, destY, _imgWidth, _imgHeight)

        e.Graphics.DrawImage(CALROZO_Screen.CleanScreenImage, destRec, srcRec, GraphicsUnit.Pixel)

        ' An empty text skips both branches, so only the picture is drawn.
        If CALROZO_Screen.CleanScreenText <> "" Then
            ' Bild oben
            If _cleanImgPosition Mod 2 Then
                Using format As New System.Drawing.StringFormat(), textFont As New Font("Arial", _fontHeight)
                    format.Alignment = StringAlignment.Far
                    ' The text ends half a picture width from the right edge, and its top sits
                    ' half a picture height above the vertical centre.
                    e.Graphics.DrawString(CALROZO_Screen.CleanScreenText, textFont, Brushes.Black, Screen.PrimaryScreen.WorkingArea.Width - (_imgWidth \ 2), (Screen.PrimaryScreen.WorkingArea.Height - _imgHeight) \ 2, format)
                End Using
            Else
                Using format As New System.Drawing.StringFormat(), textFont As New Font("Arial", _fontHeight)
                    format.Alignment = StringAlignment.Near
                    ' The text starts half a picture width from the left, just below the centred
                    ' picture's bottom plus a twentieth of its height.
                    e.Graphics.DrawString(CALROZO_Screen.CleanScreenText, textFont, Brushes.Black, _imgWidth \ 2, (Screen.PrimaryScreen.WorkingArea.Height + _imgHeight) \ 2 + (_imgHeight \ 20), format)
                End Using
            End If
        End If
    End Sub

    Private Sub Init()
        Dim xRatio As Double, yRatio As Double, ratio As Double

        ' Berechnung der max. Bildgröße
        xRatio = CDbl(Screen.PrimaryScreen.WorkingArea.Width) / 2 / CDbl(CALROZO_Screen.CleanScreenImage.Width)
        yRatio = CDbl(Screen.PrimaryScreen.WorkingArea.Height) / 2 / CDbl(CALROZO_Screen.CleanScreenImage.Height)

        ' The smaller ratio is used so that both sides fit. Example: an 800x600 picture on
        ' 1920x1040 gives xRatio 1.2 and yRatio about 0.867, so the picture becomes 693x520.
        If xRatio < yRatio Then
            ratio = xRatio
        Else
            ratio = yRatio
        End If

        _imgWidth = CALROZO_Screen.CleanScreenImage.Width * ratio
        _imgHeight = CALROZO_Screen.CleanScreenImage.Height * ratio

        If CALROZO_Screen.CleanScreenColor = Color.White Then
            _whiteBackground = True
        Else
            _whiteBackground = False
        End If

        _cleanImgPosition = (Rnd() * 1000000000) Mod 4

        ' Berechnung der noch passenden Schrifthöhe
        _fontHeight = 3
        ' Example: a 520-pixel picture gives a limit of 104, and the loop stops at the first size
        ' whose text is taller than that. Subtracting one below returns to the last size that fit.
        Using g As Graphics = Me.CreateGraphics()
            Dim measureFont As New Font("Arial", _fontHeight)
            While g.MeasureString(CALROZO_Screen.CleanScreenText, measureFont).Height <= _imgHeight \ 5
                measureFont.Dispose()
                _fontHeight += 1
                measureFont = New Font("Arial", _fontHeight)
            End While
            measureFont.Dispose()
        End Using
        ' Ausgleich eines Modulos
        _fontHeight -= 1

        tmrCountdown.Interval = 1000
        tmrCountdown.Enabled = True
    End Sub

    Private Sub CloseWindow()
        Me.Close()
    End Sub

End Class
