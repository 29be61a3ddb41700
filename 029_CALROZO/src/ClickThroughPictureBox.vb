''' <summary>
''' A PictureBox that is invisible to the mouse: it reports itself transparent to hit-testing, so
''' Windows sends clicks to the window beneath it.
''' </summary>
Public Class ClickThroughPictureBox
    Inherits PictureBox

#Region "Constructors"

    Public Sub New()
        Width = 60
        Height = 40

        ' optimize the painting
        SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        ' Opaque skips background erasing.
        SetStyle(System.Windows.Forms.ControlStyles.Opaque, True)
        SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
    End Sub

#End Region 'Constructors

#Region "Methods"

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = &H84&) Then
            ' Replying HTTRANSPARENT (-1) to WM_NCHITTEST passes mouse input to underlying windows
            ' of the same thread.
            m.Result = CType(-1, IntPtr)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

#End Region 'Methods

End Class
