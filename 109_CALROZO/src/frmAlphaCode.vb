Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class frmAlphaCode

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal Username As String, ByVal Passwort As String)
        MyBase.New()
        Me.Username = Username
        Me.Passwort_ = Passwort
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Shared members are common to every instance of this form.
    ''' </summary>
    Private Shared AlphaCodeFenster As ArrayList = New ArrayList()
    Public Shared Sichtbar As Boolean = False
    Private FormshouldClose As Boolean
    Private Anmelden As Boolean

#Region "private declarations"
    Private Passwort_ As String
    Private Username_ As String
    Private Nodepath_ As String
    Private eigeneVarMaxStatus_ As Integer
    Private Catalog_ As String
    Private EigenesVarLogstatus_ As String
    Private Titel_ As String
    Private Sprache_ As String
    Private Titelsize_ As Single


    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
    Private SLVon_Aussen_Schliessen_UeberwachungAktiv As Integer
    Private gcProgrammHeigth As Integer
    Private CheckCnt As Integer
    Private CheckMax As Integer

    Private VonAussenSchliessenUeberwachungAktiv As Boolean
    Private LetzterStatus As Integer
    Private AktuellerStatus As Integer
    Private AlarmAktiv_dialogstatus As Integer
    Private Percent As Single
    Private MaxStatusStep As Integer

    Private WithEvents TimerToFront As System.Windows.Forms.Timer
    Private Pane_ As Control

    Private Gruppe_ As String
    Private Gruppenanzahl_ As Integer

    Private rectCloseButton As Rectangle ' Rectangle for the Close button
    Private bitmapCloseEnabled As Bitmap ' Image drawn inside the Close box
    Private bitmapCloseDisabled As Bitmap ' Image shown when the app is inactive

    Private bitmapBackground As Bitmap ' Background bitmap
    Private sizeBitmap As Size ' Size of the current background bitmap

    Private ptStartMove As Point ' Mouse pos where move started
    Private ptStartCap As Point ' Top-left corner of the form when move started

    Private bStartMove As Boolean ' Flag keeping track of window moved state

    Private bBeginMove As Boolean ' Flag keeping track of window moved state

    Private CaptionHeigth As Integer ' Height of the caption area
    Private ButtonDistV As Integer
    Private ButtonDistH As Integer ' Distance from closebox to button boundaries
    Private ButtonWidth As Integer

    Private _Changetime As DateTime
    Private _timeDifference As TimeSpan

    Private Audio As Bitmap
#End Region

#Region " TaskBar Control "

    Public ReadOnly Property Passwort() As String
        Get
            Return Passwort_
        End Get
    End Property

    Public Property Username() As String
        Get
            Return Username_
        End Get
        Set(ByVal Value As String)
            Username_ = Value
        End Set
    End Property

#End Region

#Region "Properties"

    Private Shared aFloatValue As Single = 1.0F

#End Region

#Region "form handling member functions"
    Private Sub Initialize()
        Call ShowAnmeldePage()
        Sichtbar = False
    End Sub


#Region "events"

    Private Sub frmAlphaCode_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        MoveToFront(Pane_)

    End Sub

#End Region

#End Region

#Region "Logstatus Verwaltung"




#End Region


#Region "Auto close System"
    ''' <summary>
    ''' Raises the form above Pane_ again on every tick, keeping it in front.
    ''' </summary>
    Private Sub TimerToFront_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerToFront.Tick
        MoveToFront(Pane_)
    End Sub


#End Region


#Region "Caption drawing and mouse click processing"

    ''' <summary>
    ''' occurs when the mouse button is pressed
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        If (e.Button = MouseButtons.Left) Then

            Dim rectCapt As Rectangle
            ' The caption band is the top CaptionHeigth pixels of the client area. A height of
            ' zero contains no point, so no drag can start.
            rectCapt = New Rectangle(0, 0, ClientRectangle.Width, CaptionHeigth)

            If rectCapt.Contains(New Point(CInt(e.X), CInt(e.Y))) Then

                ' Test whether the move started in an available spot.
                bStartMove = True
                ' The start is stored in screen coordinates, paired with the form's location at
                ' that moment, so each move is an offset from a fixed origin.
                ptStartMove = PointToScreen(New Point(CInt(e.X), CInt(e.Y))) ' mouse
                ptStartCap = Location ' form
            End If
        End If

    End Sub

    ''' <summary>
    ''' occurs when the mouse is moved
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub ProcessMoveEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        If (e.Button = MouseButtons.Left) And bStartMove Then
            Dim pt As Point
            Dim dX As Integer
            Dim dY As Integer

            ' Screen coordinates are used because client coordinates shift as the form moves. For
            ' example, with the drag started at mouse (500,300) and the form at (100,50), a mouse
            ' at (520,310) moves the form to (120,60).
            pt = PointToScreen(New Point(CInt(e.X), CInt(e.Y)))
            dX = pt.X - ptStartMove.X
            dY = pt.Y - ptStartMove.Y

            Location = New Point(ptStartCap.X + dX, ptStartCap.Y + dY)
        End If
    End Sub

    ''' <summary>
    ''' Occurs when the mouse button is released
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        If (e.Button = MouseButtons.Left) And bStartMove Then

            bStartMove = False
            Location = New Point(ptStartCap.X + PointToScreen(New Point(CInt(e.X), CInt(e.Y))).X - ptStartMove.X, ptStartCap.Y + PointToScreen(New Point(CInt(e.X), CInt(e.Y))).Y - ptStartMove.Y)

        End If
    End Sub

    ''' <summary>
    ''' X clicked to exit key pressed or be close per machine for example
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub exTasteGedrückt(ByVal taste As String)
        ' Only the configured key reopens the sign-in page; any other key is ignored.
        If AlphaCode_KEY = taste Then
            Call ShowAnmeldePage()
        End If

    End Sub

    Private Sub frmAlphaCode_KeyDown(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub


    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' The base handler is not called. The whole form is filled with one colour before OnPaint
        ' layers the images.
        e.Graphics.FillRectangle(Brushes.LightGreen, 0, 0, Me.Width, Me.Height)
    End Sub

    ''' <summary>
    ''' Paint Event occurrs when screen would be show or change
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Draw the backdrop

        If Circute Is Nothing Then
            Null = 1
        End If

        ' Draw order sets the layering: each later image covers the earlier ones.
        e.Graphics.DrawImage(Carrier, 0, 0)
        e.Graphics.DrawImage(Rays, 0, 0)

        e.Graphics.DrawImage(bitmapBackground, 26, 13)


        ' Any exception while drawing the shield images is swallowed, so the close button below
        ' still gets painted.
        Try

            If Circute Is Nothing Then
                Stop
            End If

            ' With ShieldSensor at 0 the circuit is drawn under the switch with the closed shield;
            ' otherwise the switch goes under the circuit and the opened shield takes the same
            ' spot.
            If ShieldSensor = 0 Then
                e.Graphics.DrawImage(Circute, 51, 872)
                e.Graphics.DrawImage(ShieldSwitch, 8, 864)
                e.Graphics.DrawImage(ShieldCloseButton, 27, 883)
            Else
                e.Graphics.DrawImage(ShieldSwitch, 8, 864)
                e.Graphics.DrawImage(Circute, 51, 872)
                e.Graphics.DrawImage(ShieldOpened, 27, 883)
            End If

        Catch ex As Exception
        End Try

        ' Draw the caption graphics
        'Zeichnet den Schließbutton

        If bitmapCloseEnabled IsNot Nothing Then

            ' The image is scaled into rectCloseButton. Nothing is drawn until bitmapCloseEnabled
            ' is set.
            e.Graphics.DrawImage(bitmapCloseEnabled, rectCloseButton)
        End If

    End Sub


    Private Sub Anmeldung_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Non-client left presses only activate the form and never reach the base handler, so the
    ''' system caption's drag, close and resize do not start from them; dragging is done by
    ''' ProcessDownEvent, ProcessMoveEvent and ProcessUpEvent.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_NCLBUTTONDOWN As Int32 = &HA1
        If m.Msg = WM_NCLBUTTONDOWN Then
            Activate()
        Else
            MyBase.WndProc(m)
        End If

    End Sub


#End Region

#Region " Button Down event handling "

#End Region

    Private Sub btFreishalten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call MoveToFront(Pane_)
        ' The EventArgs passed is Nothing, so the called handler must not read it.
        btnAnmelden_Click(sender, Nothing)


    End Sub

    Private Sub btAbmelden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call MoveToBack(Pane_)

    End Sub


End Class
