' Lets the user edit a list of switch points, each with a time and an on/off value, kept in the
' "BOX_Timeline" fields of main_ini. Load sizes the arrays from Anzahl_Schaltpunkte, reads each
' time from field i and each value from field i + 1024, and lays out a near full-screen layout. So
' Anzahl_Schaltpunkte, the visible count and the min/max bounds must be set before the form is
' shown. OnPaint draws two buttons and two lines per point into an off-screen bitmap, and MouseUp
' hit-tests those same rectangles to edit times through a numeric entry screen and to toggle
' values. On closing, the first and last times are pinned, then FormClosed writes every point
' back.
Partial Class frm_Timeline_input_single

    ''' <summary>
    ''' Created on the first paint at the client size and reused by every later paint, so it keeps
    ''' that first size.
    ''' </summary>
    Dim _bmpOff As Bitmap
    Dim p_Anzahl_Schaltpunkte As Integer
    ''' <summary>
    ''' Number of rows that share the form height in Load; it must be above zero before Load,
    ''' because TasteHeight divides by it.
    ''' </summary>
    Dim p_Anzahl_SichtbarerSchaltpunkte As Integer
    Dim p_Anzahl_Schaltpunkte_Backup As Integer
    Dim Abstand_FelderY As Integer
    Dim TasteHeight As Integer
    Dim ZeitfeldBreite As Integer
    Dim SchalterfeldBreite As Integer
    Dim m_Changed As Boolean
    ''' <summary>
    ''' Value range per pixel of form height, e.g. min 0, max 1440 and height 720 give 2.0.
    ''' </summary>
    Dim myFactor As Single
    Dim m_Times_Times() As Integer
    ''' <summary>
    ''' Per-point switch state; MouseUp toggles it between 0 and 1.
    ''' </summary>
    Dim m_Times_Values() As Integer
    Dim m_Effect As Integer
    Dim m_Colors_Front() As Color
    Dim m_Colors_Back() As Color
    Dim m_FeldTexte() As Integer
    Dim p_SchaltMöglichkeiten_Min As Integer
    Dim p_SchaltMöglichkeiten_Max As Integer
    Dim p_Faktor As Decimal
    Dim p_offset As Decimal
    ''' <summary>
    ''' Bounds of the 60 by 60 OK button; MouseUp tests it as a circle inscribed in this rectangle.
    ''' </summary>
    Dim rect_OK As System.Drawing.Rectangle
    Dim rect_ESC As System.Drawing.Rectangle
    Dim m_Rectangle As System.Drawing.Rectangle

    ''' <summary>
    ''' Centres the form horizontally on x with its bottom edge 30 pixels above y. It then clamps
    ''' each edge into the screen, near edges first. For x = 100 and width 300, Left becomes -50 and
    ''' is clamped to 0. A form wider than the screen ends up with a negative Left, because the
    ''' far-edge check runs last. A call made before the form loads is overridden by the full-screen
    ''' placement in Load.
    ''' </summary>
    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Left = x - Me.Width / 2
        Me.Top = y - Me.Height - 30
        If Me.Left < 0 Then
            Me.Left = 0
        End If
        If Me.Top < 0 Then
            Me.Top = 0
        End If
        If Me.Top + Me.Height > ScreenHeight Then
            Me.Top = ScreenHeight - Me.Height
        End If
        If Me.Left + Me.Width > ScreenWidth Then
            Me.Left = ScreenWidth - Me.Width
        End If
    End Sub

    Public Property Anzahl_Schaltpunkte() As Integer
        Get
            Return Me.p_Anzahl_Schaltpunkte
        End Get
        Set(ByVal Value As Integer)
            Me.p_Anzahl_Schaltpunkte = Value
        End Set
    End Property
    Public Property Anzahl_Schaltpunkte_Backup() As Integer
        Get
            Return Me.p_Anzahl_Schaltpunkte_Backup
        End Get
        Set(ByVal Value As Integer)
            Me.p_Anzahl_Schaltpunkte_Backup = Value
        End Set
    End Property

#Region "Hilfsvariablen Öffentliche Properties"
    ''' <summary>
    ''' Lower bound for edited times; it also enters myFactor in Load.
    ''' </summary>
    Public Property SchaltMöglichkeiten_Min() As Integer
        Get
            Return p_SchaltMöglichkeiten_Min
        End Get
        Set(ByVal Value As Integer)
            p_SchaltMöglichkeiten_Min = Value
        End Set
    End Property
    ''' <summary>
    ''' Upper bound for edited times, and the time the last point is pinned to on closing.
    ''' </summary>
    Public Property SchaltMöglichkeiten_max() As Integer
        Get
            Return p_SchaltMöglichkeiten_Max
        End Get
        Set(ByVal Value As Integer)
            p_SchaltMöglichkeiten_Max = Value
        End Set
    End Property

    Public Property offset() As Decimal
        Get
            Return p_offset
        End Get
        Set(ByVal Value As Decimal)
            p_offset = Value
        End Set
    End Property
    Public Property Faktor() As Decimal
        Get
            Return p_Faktor
        End Get
        Set(ByVal Value As Decimal)
            p_Faktor = Value
        End Set
    End Property

#End Region


#Region "Funktionelle Variablen Öffentliche Properties"
    ''' <summary>
    ''' Default property, so frm(i) reads or writes the text code passed to SchalterDarstellen for
    ''' point i.
    ''' </summary>
    Default Public Property FeldTexte(ByVal index As Integer) As Integer
        Get
            Return m_FeldTexte(index)
        End Get
        Set(ByVal Value As Integer)
            m_FeldTexte(index) = Value
        End Set
    End Property

    Public Property SchalterVordergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            Return m_Colors_Front(index)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Colors_Front(index) = Value
        End Set
    End Property

    Public Property SchalterHintergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            Return m_Colors_Back(index)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Colors_Back(index) = Value
        End Set
    End Property

    Public Property Effect() As Integer
        Get
            Return m_Effect
        End Get
        Set(ByVal Value As Integer)
            m_Effect = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the array that Load rebuilds with ReDim and refills from main_ini, so times set
    ''' before the form loads are discarded.
    ''' </summary>
    Public Property Times(ByVal index As Integer) As Integer
        Get
            Return m_Times_Times(index)
        End Get
        Set(ByVal Value As Integer)
            m_Times_Times(index) = Value
        End Set
    End Property
    Public Property Values(ByVal index As Integer) As Integer
        Get
            Return m_Times_Values(index)
        End Get
        Set(ByVal Value As Integer)
            m_Times_Values(index) = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Runs after Closing has pinned the end times, whatever the DialogResult. Point i goes to
    ''' field i and its value to field i + 1024, e.g. point 3 to fields 3 and 1027, mirroring Load.
    ''' The two ranges stay apart only while there are at most 1024 points.
    ''' </summary>
    Private Sub frm_Timeline_input_single_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        For i As Integer = 0 To Me.Anzahl_Schaltpunkte - 1
            main_ini.WriteFeldWert("BOX_Timeline", i, Me.Times(i))
            main_ini.WriteFeldWert("BOX_Timeline", i + 1024, Me.Values(i))
        Next
    End Sub

    ''' <summary>
    ''' Forces the first time to 0 and the last to the maximum, so the saved timeline spans the full
    ''' range. With a single point, the i = 0 branch wins and its time becomes 0.
    ''' </summary>
    Private Sub frm_Timeline_input_single_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        For i As Integer = 0 To Me.Anzahl_Schaltpunkte - 1
            If i = 0 Then
                Times(i) = 0
            ElseIf i = Me.Anzahl_Schaltpunkte - 1 Then
                Times(i) = Me.SchaltMöglichkeiten_max
            End If
        Next
    End Sub


    Private Sub frm_Timeline_input_single_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Setting DialogResult closes a form shown modally.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
    Private Sub frm_Timeline_input_single_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Debug.WriteLine("Form Key Press")
    End Sub

    Public Sub Numerisch_Press(ByVal w As String)
        Debug.Assert(False)
    End Sub
    Private Sub frm_Timeline_input_single_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SelectNextControl(Me, True, True, True, True)

        ' ReDim takes an upper bound, so n points give n + 1 slots; the loop fills slots 0 to n -
        ' 1 and the extra slot stays 0.
        ReDim m_Times_Times(Me.Anzahl_Schaltpunkte)
        ReDim m_Times_Values(Me.Anzahl_Schaltpunkte)

        For i As Integer = 0 To Me.p_Anzahl_Schaltpunkte - 1
            Me.m_Times_Times(i) = main_ini.ReadFeldWert("BOX_Timeline", i)
            Me.m_Times_Values(i) = main_ini.ReadFeldWert("BOX_Timeline", i + 1024)

        Next


        Me.VScrollBar1.Minimum = 0
        Me.VScrollBar1.Maximum = Me.p_Anzahl_Schaltpunkte
        ' The final Maximum is total points minus visible points, so the scroll range is how far
        ' the visible window can move.
        Me.VScrollBar1.Maximum = Me.p_Anzahl_Schaltpunkte - Me.p_Anzahl_SichtbarerSchaltpunkte
        Me.VScrollBar1.Value = 0
        Me.VScrollBar1.SmallChange = 1


        ' Painting still goes through _bmpOff in OnPaint; this flag only adds the form's own
        ' buffering.
        Me.DoubleBuffered = True
        Me.Text = ""
        Me.Left = 0 : Me.Top = 0
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight - 20

        ' The width is split into thirds. With a width of 1200, OK sits at x = 400 + 400 - 200 -
        ' 30 = 570 and ESC at 970, both 60 pixels above the bottom.
        ZeitfeldBreite = Me.Width / 3
        SchalterfeldBreite = Me.Width / 3

        Abstand_FelderY = 5
        ' Height left after the gaps, shared by the visible rows. With a height of 780 and 10
        ' visible rows, (780 - 55) / 10 = 72.5, which rounds to even and gives 72.
        TasteHeight = (Me.Height - ((p_Anzahl_SichtbarerSchaltpunkte + 1) * Abstand_FelderY)) / (p_Anzahl_SichtbarerSchaltpunkte)

        rect_OK = New Rectangle(ZeitfeldBreite + SchalterfeldBreite - SchalterfeldBreite / 2 - 60 / 2, Me.Height - 60, 60, 60)
        rect_ESC = New Rectangle(ZeitfeldBreite + SchalterfeldBreite + SchalterfeldBreite / 2 - 60 / 2, Me.Height - 60, 60, 60)

        myFactor = (Me.SchaltMöglichkeiten_max - Me.SchaltMöglichkeiten_Min) / Me.Height


    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Skips painting once the form is disposed.
        If Me.IsDisposed = True Then Exit Sub
        Dim gfxBuffer As Drawing.Graphics
        If _bmpOff Is Nothing Then
            _bmpOff = New Drawing.Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
        End If
        ' A new Graphics is built on each paint and disposed at the end, while the bitmap itself
        ' is kept.
        gfxBuffer = Drawing.Graphics.FromImage(_bmpOff)
        gfxBuffer.InterpolationMode = Drawing2D.InterpolationMode.High

        ' clear the background
        gfxBuffer.DrawImageUnscaled(Me.BackgroundImage, 0, 0)

        Dim r As New System.Drawing.Rectangle
        ' Limits the effect area to the clip size, anchored at the origin rather than at the
        ' clip's own position.
        r = RectangleIntersect(New Rectangle(0, 0, _bmpOff.Width, _bmpOff.Height), New Rectangle(0, 0, e.ClipRectangle.Width, e.ClipRectangle.Height))

        DrawEffect_(gfxBuffer, m_Effect, r.X, r.Y, r.Width, r.Height, Me.ForeColor, Me.BackColor)

        ' For each point, draws the time button, the value button and two separator lines. The
        ' rectangles come from the same Rectange_* and Rectangle_* helpers that MouseUp hit-tests.
        For i As Integer = 0 To Me.Anzahl_Schaltpunkte - 1 Step 1


            ' Draw Buttons for Description of the Time Points
            ' ###############################################

            Dim m_Rectangle As Rectangle = Me.Rectange_Times(i)

            Me.SchalterDarstellen(gfxBuffer, m_Rectangle, i, m_Colors_Front(i), m_Colors_Back(i), m_FeldTexte(i))



            ' Draw Buttons for Toggle the Values of the Time Points
            ' #####################################################

            ' Berechne Position
            ' #################
            m_Rectangle = Me.Rectange_Values(i)

            Me.SchalterDarstellen(gfxBuffer, m_Rectangle, i, m_Colors_Front(i), m_Colors_Back(i), m_FeldTexte(i))

            ' Draw line for separating tow Time Points
            ' ########################################

            ' Berechne Position
            ' #################

            m_Rectangle = Me.Rectangle_Lines(i)
            Me.LinieDarstellen(gfxBuffer, m_Rectangle)

            ' Draw Line for separating Description and Values of a Time Point
            ' ###############################################################
            m_Rectangle = Me.Rectangle_Linear(i)
            Me.LinieDarstellen(gfxBuffer, m_Rectangle)

        Next


        ZeichneErledigtTaste(gfxBuffer, rect_ESC, False)
        ZeichneOkTaste(gfxBuffer, rect_OK, False)

        ' Copies the finished frame to the screen in one draw call.
        e.Graphics.DrawImageUnscaled(_bmpOff, 0, 0)
        gfxBuffer.Dispose()

    End Sub


    ''' <summary>
    ''' Ignores the effect code, coordinates and colours, and fills the whole form area with blue.
    ''' </summary>
    Private Sub DrawEffect_(ByRef g As System.Drawing.Graphics, ByVal effects As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal w As Integer, ByVal h As Integer, ByVal fcol As Color, ByVal bcol As Color)
        Using br As New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
            g.FillRectangle(br, 0, 0, Me.Width, Me.Height)
        End Using
    End Sub

    Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        ' Untersuche, ob OK-Taste berührt wird
        ' ####################################

        If PointInCircle(New Point(e.X, e.Y), rect_OK.Left + rect_OK.Width / 2, rect_OK.Top + rect_OK.Height / 2, rect_OK.Width / 2) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If
        If PointInCircle(New Point(e.X, e.Y), rect_ESC.Left + rect_ESC.Width / 2, rect_ESC.Top + rect_ESC.Height / 2, rect_ESC.Width / 2) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If

        ' Untersuche, ob eine der Buttons berührt wurde
        ' #############################################
        Dim m_Rectangle As System.Drawing.Rectangle

        For i As Integer = 0 To p_Anzahl_Schaltpunkte - 1 Step 1

            m_Rectangle = Me.Rectange_Times(i)
            If m_Rectangle.Contains(e.X, e.Y) = True Then
                ' Opens the numeric entry screen with the current time and the bounds. Its last
                ' numbers derive from i, e.g. 15200 and 10200 for point 2.
                Dim NewValue As Integer = In_Check_Screen_Numeric(Me.Times(i), 0, Me.SchaltMöglichkeiten_max, Me.SchaltMöglichkeiten_Min, "Neuen Zeitpunkt", "Zeitpunkt Nr. " & i, i * 100 + 15000, 10000 + i * 100, m_Colors_Front(i), m_Colors_Back(i))
                ' The result for point 0 is dropped, so the first time cannot be edited here and
                ' stays pinned to 0 on closing. Every other point is clamped into [min, max], e.g.
                ' 1500 with max 1440 becomes 1440.
                If i > 0 Then
                    If i < Me.Anzahl_Schaltpunkte - 1 Then
                        If NewValue < Me.SchaltMöglichkeiten_Min Then
                            NewValue = Me.SchaltMöglichkeiten_Min
                        ElseIf NewValue > SchaltMöglichkeiten_max Then
                            NewValue = Me.SchaltMöglichkeiten_max
                        End If
                        Me.Times(i) = NewValue
                        Me.Invalidate()
                    Else
                        If i = Me.Anzahl_Schaltpunkte - 1 Then
                            If NewValue < Me.SchaltMöglichkeiten_Min Then
                                NewValue = Me.SchaltMöglichkeiten_Min
                            ElseIf NewValue > SchaltMöglichkeiten_max Then
                                NewValue = Me.SchaltMöglichkeiten_max
                            End If
                            Me.Times(i) = NewValue
                            Me.Invalidate()
                        End If

                    End If

                End If

            End If

            m_Rectangle = Me.Rectange_Values(i)
            If m_Rectangle.Contains(e.X, e.Y) = True Then
                ' Any nonzero value becomes 0 and 0 becomes 1.
                If Me.Values(i) = 0 Then
                    Me.Values(i) = 1
                Else
                    Me.Values(i) = 0
                End If
                Me.Invalidate()
            End If
        Next
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        ' The timer is disabled first so it fires only once, then the OK result closes a modal
        ' form.
        VonAussenSchliessenUeberwachung.Enabled = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
