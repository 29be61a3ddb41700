' Shows a borderless, always-on-top form filled with one solid royal-blue color, with its
' countdown timer set from a number of seconds given to the constructor. Mouse-move, key-down and
' click handlers are attached in the constructor, and painting redraws the whole client area in
' the form's background color.
Partial Public Class frmCleanScreen
    Private mState As ScreenState
    Private mCounter As Integer
    Private mStartX As Integer
    Private mStartY As Integer
    Private mLastX As Integer
    Private mLastY As Integer
    Private mClosing As Boolean

    Public Sub New(ByVal seconds As Short)
        InitializeComponent()

        ' Seconds become milliseconds, so 30 gives 30000; a Short at most 32767 times 1000 still
        ' fits an Integer.
        Me.tmrCountdown.Interval = seconds * 1000

        Me.FormBorderStyle = FormBorderStyle.None

        Me.TopMost = True
        Me.BackColor = Color.RoyalBlue
        AddHandler Me.MouseMove, AddressOf frmCleanScreen_MouseMove
        AddHandler Me.KeyDown, AddressOf frmCleanScreen_KeyDown
        AddHandler Me.MouseClick, AddressOf frmCleanScreen_MouseClick
    End Sub

    Private Sub frmCleanScreen_MouseMove(ByVal a As Object, ByVal b As EventArgs)
    End Sub
    Private Sub frmCleanScreen_KeyDown(ByVal a As Object, ByVal b As KeyEventArgs)
    End Sub
    Private Sub frmCleanScreen_MouseClick(ByVal a As Object, ByVal b As EventArgs)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Both gradient ends are BackColor, so the fill is uniform and the 95-degree angle changes
        ' nothing visible.
        Using brush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Me.BackColor, Me.BackColor, 95.0F)
            e.Graphics.FillRectangle(brush, ClientRectangle)
        End Using
    End Sub
End Class
