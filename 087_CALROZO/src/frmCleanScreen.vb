''' <summary>
''' Fills the primary screen with a cleaning image and a seconds countdown, then closes when the
''' count runs out or when Escape is released. A one-second timer lowers the count and triggers a
''' repaint on each tick. Every fourth tick it swaps the black and white backgrounds and moves the
''' image to the next corner clockwise. OnPaint draws the whole frame into an off-screen bitmap and
''' copies it to the form in one step. Init sets the image and font size from the screen size before
''' the first paint.
''' </summary>
Public Class frmCleanScreen

    Private _cleanImgPosition As picPosition
    Private _countdown As Integer = 30
    Private _imgWidth As Integer = 256
    Private _imgHeight As Integer = 230
    Private _fontHeight As Integer = 32
    Private _tickCount As Integer = 0
    Private _whiteBackground As Boolean = False

    Public Sub New(ByVal seconds As Short)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Der ganze Bildschirm ab 0/0, nicht die Stelle, die das System wählt.
        Me.StartPosition = FormStartPosition.Manual
        Me.Left = 0
        Me.Top = 0
        Me.Width = Screen.PrimaryScreen.Bounds.Width
        Me.Height = Screen.PrimaryScreen.Bounds.Height

        ' A count of zero or less would close the form on the first tick, so those values fall
        ' back to 30.
        If seconds > 0 Then
            _countdown = seconds
        Else
            _countdown = 30
        End If

        Init()

    End Sub

    Private Sub tmrCountdown_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCountdown.Tick
        ' The count goes down to 0 and is still shown; only the tick after that closes the form,
        ' so a 30-second count closes on the 31st tick.
        If _countdown >= 1 Then
            _countdown -= 1
            ' _tickCount runs 0, 1, 2, 3 over four ticks and is reset on the fourth, so the
            ' background and corner change once every four seconds: TopLeft, TopRight,
            ' BottomRight, BottomLeft, then TopLeft again.
            If _tickCount >= 3 Then
                _tickCount = 0

                _whiteBackground = Not _whiteBackground

                Select Case _cleanImgPosition
                    Case picPosition.TopLeft
                        _cleanImgPosition = picPosition.TopRight
                    Case picPosition.TopRight
                        _cleanImgPosition = picPosition.BottomRight
                    Case picPosition.BottomRight
                        _cleanImgPosition = picPosition.BottomLeft
                    Case picPosition.BottomLeft
                        _cleanImgPosition = picPosition.TopLeft
                End Select
            Else
                _tickCount += 1
            End If
            Me.Invalidate()
        Else
            CloseWindow()
        End If
    End Sub

    Private Sub frmCleanScreen_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                CloseWindow()
        End Select
    End Sub

    Private Sub frmCleanScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        tmrCountdown.Interval = 1000
        tmrCountdown.Enabled = True
    End Sub

#Region "Private"

    ''' <summary>
    ''' Skipping the background erase avoids flicker, since OnPaint covers every pixel of the form
    ''' with its off-screen bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Want to prevent background from being drawn by Windows, Override => And do nothing

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim isBitmap As Bitmap = Nothing
        Dim dstRect, srcRect As Rectangle
        Dim GDIGraphics As Graphics = Nothing
        Dim sourceImg As Image = Nothing
        Dim fnt As Font = Nothing
        Dim brush As SolidBrush = Nothing
        dstRect = New Rectangle
        srcRect = New Rectangle
        Dim x, y As Integer
        Dim str As String = Nothing
        Dim strDim As SizeF
        Try
            ' The off-screen bitmap is the size of the form; drawing there first and copying it
            ' once at the end keeps partly drawn frames off the screen.
            isBitmap = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            GDIGraphics = Graphics.FromImage(isBitmap)

            Select Case _cleanImgPosition
                Case picPosition.TopLeft
                    x = 0
                    y = 0
                Case picPosition.TopRight
                    x = Me.Width - _imgWidth
                    y = 0
                Case picPosition.BottomRight
                    x = Me.Width - _imgWidth
                    y = Me.Height - _imgHeight
                Case picPosition.BottomLeft
                    x = 0
                    y = Me.Height - _imgHeight
            End Select

            If _whiteBackground Then
                sourceImg = GetImageFromResource("SYSTEM_CleanScreen_White.PNG")
            Else
                sourceImg = GetImageFromResource("SYSTEM_CleanScreen.PNG")
            End If

            srcRect = New Rectangle(0, 0, sourceImg.Width, sourceImg.Height)
            dstRect = New Rectangle(x, y, _imgWidth, _imgHeight)

            If _whiteBackground Then
                GDIGraphics.Clear(Color.White)
            Else
                GDIGraphics.Clear(Color.Black)
            End If

            GDIGraphics.DrawImage(sourceImg, dstRect, srcRect, GraphicsUnit.Pixel)

            str = _countdown.ToString()
            fnt = New Font(FontFamily.GenericSansSerif, _fontHeight, FontStyle.Regular)
            strDim = GDIGraphics.MeasureString(str, fnt)

            If _whiteBackground Then
                brush = New SolidBrush(Color.Black)
            Else
                brush = New SolidBrush(Color.White)
            End If

            ' The countdown is aligned to the right and bottom edges of the image's lower-right
            ' corner, using the measured text size.
            GDIGraphics.DrawString(str, fnt, brush, (x + _imgWidth) - strDim.Width, (y + _imgHeight) - strDim.Height)
            e.Graphics.DrawImage(isBitmap, 0, 0)
        Catch
        Finally

            ' The GDI objects created above are disposed on every path, including when drawing
            ' fails.
            sourceImg = Nothing
            dstRect = Nothing
            srcRect = Nothing
            str = Nothing
            If GDIGraphics IsNot Nothing Then
                GDIGraphics.Dispose()
                GDIGraphics = Nothing
            End If

            If isBitmap IsNot Nothing Then
                isBitmap.Dispose()
                isBitmap = Nothing
            End If

            If fnt IsNot Nothing Then
                fnt.Dispose()
                fnt = Nothing
            End If

            If brush IsNot Nothing Then
                brush.Dispose()
                brush = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Scales the 128 x 115 base image down so it fits within a quarter of the screen in each
    ''' direction, and scales the font by the same factor; the image is never enlarged.
    ''' </summary>
    Private Sub Init()
        Try
            Dim scrWidth As Integer = Screen.PrimaryScreen.Bounds.Width
            Dim scrHeight As Integer = Screen.PrimaryScreen.Bounds.Height

            ' original image size
            Dim imgWidth As Integer = 128
            Dim imgHeight As Integer = 115

            ' default scale = original size
            Dim scale As Double = 1

            ' max boundary of image width/height
            Dim sWidth As Integer = CInt(scrWidth / 4)
            Dim sHeight As Integer = CInt(scrHeight / 4)

            Dim scaleW As Double = sWidth / imgWidth
            Dim scaleH As Double = sHeight / imgHeight

            ' On a 1024 x 768 screen the limits are 256 x 192, both factors exceed 1, and the
            ' image stays 128 x 115 with a 32 point font. On a 320 x 240 screen the limits are 80
            ' x 60, the factors are 0.625 and about 0.52, and the result is 67 x 60 with a 17
            ' point font.
            If scaleW < 1.0 OrElse scaleH < 1.0 Then
                ' set scale to the smaller one
                scale = Math.Min(scaleW, scaleH)
                _imgWidth = CInt(imgWidth * scale)
                _imgHeight = CInt(imgHeight * scale)
                _fontHeight = CInt(_fontHeight * scale)

                If _fontHeight < 1 Then
                    _fontHeight = 1
                End If
            Else
                _imgWidth = imgWidth
                _imgHeight = imgHeight
            End If
        Catch
            ' set image width/height by default
            _imgWidth = 256
            _imgHeight = 230
            _fontHeight = 32
        End Try
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer before closing keeps further ticks from running; the
    ''' Nothing check makes repeated calls skip the timer part.
    ''' </summary>
    Private Sub CloseWindow()
        If tmrCountdown IsNot Nothing Then
            tmrCountdown.Enabled = False
            tmrCountdown.Dispose()
            tmrCountdown = Nothing
        End If

        Me.Close()
    End Sub

#End Region

#Region "Enums"

    ''' <summary>
    ''' Corner order used by the tick handler; TopLeft is the default value, so the image starts
    ''' there.
    ''' </summary>
    Private Enum picPosition
        TopLeft = 0
        TopRight = 1
        BottomRight = 2
        BottomLeft = 4
    End Enum

#End Region

End Class
