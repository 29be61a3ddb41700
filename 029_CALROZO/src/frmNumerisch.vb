' A borderless, topmost numeric keypad window whose two background bitmaps come from LoadPictureA
' and which repaints itself once a second through Timer1. On mouse-down it records the touched
' button's text and rectangle, and on mouse-up it hands these, plus the gesture and zoom fields,
' to TouchRelease. WndProc sets m_bInForm on every window-position change, and the
' VonAussenSchliessenUeberwachung tick reads and clears that flag. FormClosing and a tick that
' finds the flag cleared both hide the form. Outside demo mode, on a gb_SybaGeraet device, they
' also send the TX display command, either as a remote command or as a written line.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public Class frmNumerisch
    Private Shared zoomFactor As Single = 1
    Private m_bZeit As Boolean
    Private m_bDatum As Boolean
    Private m_Teilung As ZeitfeldTeilung
    Private m_iZeit As Short
    Private m_iDatum As Short
    Private m_Rectangle As Rectangle
    Private m_Desktop As Rectangle
    Private bVerschieben As Boolean
    Public m_sZeit As String
    Public m_sDatum As String
    Private m_RemoteBildSteuerungAus As Boolean

    Public lblWertA As CALROZO.CPbAlphaZeichen
    Public BGContainer2A As CPbAlphaZeichen
    Public BGContainer3A As CPbAlphaZeichen

    ''' <summary>
    ''' Gesture and zoom state from here down is passed to TouchRelease on every mouse-up, so it
    ''' lives in fields and persists from one touch to the next.
    ''' </summary>
    Private _pressedButtonText As String
    Private m_originalSize As Size
    Private m_gestureEndPoint As Point
    Private m_referencePoint As Point
    Private m_sizing As Boolean
    Private m_sizeChanged As Boolean
    Private m_initZoomDist As Integer
    Private m_zoomedTasteWidth As Integer
    Private m_zoomedTasteHeight As Integer
    Private m_zoomedTxtHeight As Integer
    Private m_zoomedMinMaxHeight As Integer
    Private m_xDiff As Integer
    Private m_yDiff As Integer
    Private m_lastZoomRefresh As DateTime
    Private m_zoomTimespan As TimeSpan
    Private KeyboardYOffset As Integer
    Private myFactor As Single
    Private TasteWidth As Integer
    Private TasteHeight As Integer
    Private TxtHeight As Integer
    Private MinMaxHeight As Integer
    ''' <summary>
    ''' Passed to GetTouchedButtonText on mouse-down and reused on mouse-up by isButtonCloseKeyboard
    ''' and TouchRelease; Activated also uses its X as the left edge when bVerschieben is set.
    ''' </summary>
    Private _clickedButtonRect As Rectangle
    Private _bmpKeyboard As Bitmap

    ReadOnly Property Zeit() As Short
        Get

        End Get
    End Property
    Property ZeitString() As String
        Get
            Return m_sZeit
        End Get
        Set(ByVal Value As String)
            m_sZeit = Value
        End Set
    End Property
    Property DatumString() As String
        Get
            Return m_sDatum
        End Get
        Set(ByVal Value As String)
            m_sDatum = Value
        End Set
    End Property
    ReadOnly Property Datum() As Short
        Get

        End Get
    End Property
    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    ''' <summary>
    ''' The three position assignments overwrite each other in turn, so the form ends at Left =
    ''' LocationKeyboard2X and Top = 0; the desktop-based Left is replaced immediately.
    ''' </summary>
    Public Sub New(ByVal tRectangle As Rectangle, ByVal Rectdesktop As System.Drawing.Rectangle)
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

        Me.StartPosition = FormStartPosition.Manual
        Me.Left = Rectdesktop.Right + 1

        SetLocation(LocationKeyboard2X, LocationKeyboard2Y)

        Me.Top = 0
        m_Rectangle = tRectangle
        m_Desktop = Rectdesktop
        BGContainer2A = LoadPictureA(CBNumeric2)
        BGContainer3A = LoadPictureA(CBNumeric3)

        ' A 1000 ms interval makes Timer1_Tick repaint the form once per second for the form's
        ' lifetime.
        Timer1.Interval = 1000
        Timer1.Start()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    ''' <summary>
    ''' Unlike the other constructor, Top is left at LocationKeyboard2Y. This one also stores the
    ''' time/date flags and division and creates lblWertA before loading the backgrounds.
    ''' </summary>
    Public Sub New(ByVal Zeit As Boolean, ByVal Datum As Boolean, ByVal Teilung As ZeitfeldTeilung, ByVal tRectangle As Rectangle, ByVal Rectdesktop As System.Drawing.Rectangle)
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        Me.StartPosition = FormStartPosition.Manual
        Me.Left = Rectdesktop.Right + 1
        SetLocation(LocationKeyboard2X, LocationKeyboard2Y)
        m_bZeit = Zeit
        m_bDatum = Datum
        m_Teilung = Teilung
        m_Rectangle = tRectangle
        m_Desktop = Rectdesktop
        lblWertA = CreateNewPictureA()
        BGContainer2A = LoadPictureA(CBNumeric2)
        BGContainer3A = LoadPictureA(CBNumeric3)
        Timer1.Interval = 1000
        Timer1.Start()
        Me.BringToFront()
        Me.TopMost = True
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Left = x
        Me.Top = y
    End Sub

    ''' <summary>
    ''' The form is hidden first, so it disappears even if sending the command throws; the empty
    ''' Catch lets closing go on after such an error. The serial form of the command is TX_DISPLAY,
    ''' then "1", then a carriage return.
    ''' </summary>
    Private Sub frmNumerisch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Me.Visible = False
            If Not gbDemo Then
                If gb_SybaGeraet Then
                    gbTX_Display_Zustand = True
                    If gb_RemoteBildsteuerung Then
                        SendRemoteCommandsTX(1)
                    Else
                        WriteLine(TX_DISPLAY & "1" & Chr(&HD))
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub frmNumerisch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub
    Private Sub frmNumerisch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub
    Private Sub frmNumerisch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    End Sub
    ''' <summary>
    ''' HWND_TOPMOST with SWP_NOMOVE and SWP_NOSIZE changes only the Z-order, so the position set in
    ''' the constructor is kept.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetWindowPos(Me.Handle, New IntPtr(HWND_TOPMOST), 0, 0, 0, 0, _
                        SWP_NOMOVE Or SWP_NOSIZE)
            Me.BringToFront()
            Me.TopMost = True
            'ist auch schon im New enthalten
        Catch
        End Try
    End Sub
    Public Sub Numerisch_Press(ByVal w As String)
    End Sub
    Private Sub TasteGedrückt(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Function GetTimeValue(ByVal InputString As String, ByVal Divisor As Integer, ByRef Wert As Short) As Short
    End Function
    Public Function GetDateValue(ByVal InputString As String, ByRef Wert As Short) As Integer
    End Function
    Private Function PrüfeMinMax() As Boolean
        Return True
    End Function

    Private Sub Form3_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub
    ''' <summary>
    ''' When KeyboardVisible is false, the window is restored to Normal and a drag of its own size
    ''' is started. It then pumps messages with short pauses and is hidden with SW_HIDE. Positioning
    ''' below runs in either case.
    ''' </summary>
    Private Sub frmNumerisch_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try

            If Not KeyboardVisible Then
                Me.WindowState = FormWindowState.Normal
                Dim rect As System.Drawing.Rectangle
                rect.Location = New System.Drawing.Point(0, 0)
                rect.Size = Me.Size
                Me.DoDragDrop(rect, DragDropEffects.Copy)
                System.Threading.Thread.Sleep(200)
                System.Windows.Forms.Application.DoEvents()
                ShowWindow(Me.Handle.ToInt32, SW_HIDE)
                System.Threading.Thread.Sleep(200)
                System.Windows.Forms.Application.DoEvents()
            End If


            If bVerschieben Then
                Me.Left = _clickedButtonRect.X
            Else
                Me.Left = PccStartX
            End If

            ' Keeps the right edge 3 pixels inside the working area, e.g. working width 1024,
            ' Width 300, Left 800 gives 1100 > 1024, so Left becomes 721.
            If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 3
            ' The test uses 24 plus Height rather than the current Top. For example, with working
            ' height 600 and Height 590, 614 > 600, so Top becomes 7.
            If 24 + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height - 3
        Catch

        End Try
    End Sub

    Private Sub frmNumerisch_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' The touch point is matched against the Numeric layout scaled from m_originalSize, before
        ' sizing is checked, so a button text is recorded even during a resize.
        _pressedButtonText = GetTouchedButtonText(DesignerFenster.Numeric, e.Location, m_originalSize, _clickedButtonRect)

        If m_sizing Then

        Else

            ' Only outside a sizing gesture does the press go on to CbForms.Mouse_Down.
            CbForms.Mouse_Down(e.Location)
        End If

    End Sub

    Private Sub frmNumerisch_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' The close-button check runs before TouchRelease, using the rectangle captured on
        ' mouse-down rather than the release point.
        isButtonCloseKeyboard(e, _clickedButtonRect)

        TouchRelease(DesignerFenster.Numeric, _pressedButtonText, e.Location, _clickedButtonRect, m_originalSize, m_sizing, m_referencePoint, m_gestureEndPoint, m_sizeChanged, m_initZoomDist,
                m_zoomTimespan, m_lastZoomRefresh, m_xDiff, m_yDiff, m_zoomedTasteWidth, m_zoomedTasteHeight, m_zoomedTxtHeight, m_zoomedMinMaxHeight, VScrollBar1, Me, Me, CType(Me, Windows.Forms.Form))
    End Sub

    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String
    End Function

    ' raising the FormBorderStyle.None window for Win32 is "documented" quite Okay, just a little scattered.
    ' KB MSDN article Q113855 - HOWTO: Use the WM_NCHITTEST Message to Move a Window explains what to do.
    ' The article mentiones WM_LBUTTONDOWN but WM_NCLBUTTONDOWN works since WM_NCHITTEST is sent for both!
    ' KB MSDN article Q208075 - DocError: FormBorderStyle Property Value Incorrect mentiones clearly that 
    ' FormBorderStyle.None is capable of seeing the sizing grip too.
    ' KB MSDN article Q326520 - INFO--Why Use the WM_NCHITTEST Windows Message? explains how to have hot zones
    ' for resizing the window

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Any move or resize counts as activity: the flag makes the next watchdog tick keep the
        ' window instead of hiding it.
        If (m.Msg = WM_WINDOWPOSCHANGED) Then
            m_bInForm = True
            gbInSizeOfScale = True
        End If
        ' pass everything that is not WM_NCHITTEST to the base form.
        If (m.Msg <> WM_NCHITTEST) Then
            ' Every message except hit-testing is handled by the base form alone.
            MyBase.WndProc(m)
            ' but never return rudeAppActivated status -> do a trick!
            If (m.Msg = HSHELL_RUDEAPPACTIVATED) Then
                ' After the base form handles HSHELL_RUDEAPPACTIVATED, the same message is sent
                ' again as WM_NCACTIVATE with wParam 1, which draws the non-client area as active.
                m.Msg = WM_NCACTIVATE
                m.WParam = New IntPtr(1)
                MyBase.WndProc(m)
            End If
            Return
        End If

        ' Let the form do most of the of the message processing
        MyBase.WndProc(m)

        ' m.result will contain the result the form calculated above
        If (m.Result.ToInt32() = HTCLIENT) Then
            ' Only points the base form reported as client area are reclassified; every other
            ' hit-test result passes through unchanged.
            Const RESIZE_HANDLE_SIZE As Integer = 8
            ' If we are on the four corners of the form...
            ' -> send back the coordinates of the various corners, 
            ' -> getting the proper resize cursor (the user sees)
            Dim screenPoint As Point = New Point(CType(m.LParam, UInt32) And &HFFFF, (CType(m.LParam, UInt32) >> 16) And &HFFFF)

            Dim clientPoint As Point = Me.PointToClient(screenPoint)
            ' Only the left edge has resize zones. Within 8 pixels of both the left and the top
            ' edge the result is HTTOPLEFT. With ClientSize.Height 200, the point (5,195)
            ' satisfies 5 <= 8 and 195 >= 192, giving HTBOTTOMLEFT. Other points stay HTCLIENT.
            If (clientPoint.X <= RESIZE_HANDLE_SIZE) Then
                If (clientPoint.Y <= RESIZE_HANDLE_SIZE) Then
                    m.Result = New IntPtr(HTTOPLEFT)
                    Return
                End If

                If (clientPoint.Y >= Me.ClientSize.Height - RESIZE_HANDLE_SIZE) Then
                    m.Result = New IntPtr(HTBOTTOMLEFT)
                    Return
                End If
            End If
        End If

    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The green frame is drawn before MyBase.OnPaint, so Paint handlers draw on top of it; the
        ' -2 keeps the right and bottom lines inside the window.
        If gb_Paint_Boarder Then
            Using pen As New Pen(Color.Green)
                e.Graphics.DrawRectangle(pen, 0, 0, Me.Width - 2, Me.Height - 2)
            End Using
        End If

        MyBase.OnPaint(e)

    End Sub
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        ' Stopping first makes each start a single check; the timer runs again only if it is
        ' restarted.
        VonAussenSchliessenUeberwachung.Stop()
        ' A cleared flag means no WM_WINDOWPOSCHANGED since the previous check, so the form is
        ' hidden and the same display command as in FormClosing is sent, without closing the form.
        ' Otherwise the flag is reset so that the next check needs fresh activity.
        If m_bInForm = False Then

            Me.Visible = False
            If Not gbDemo Then
                If gb_SybaGeraet Then
                    gbTX_Display_Zustand = True
                    If gb_RemoteBildsteuerung Then
                        SendRemoteCommandsTX(1)
                    Else
                        WriteLine(TX_DISPLAY & "1" & Chr(&HD))
                    End If
                End If
            End If
        Else
            m_bInForm = False
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Refresh invalidates and repaints at once, so OnPaint, and with it the optional border,
        ' runs every second.
        Me.Refresh()
    End Sub

End Class
