' A single status bar form that shows the current time and date and keeps a set of state flags.
' Callers reach it only through getInstance, because the constructor is private. Timer1 refreshes
' the time and date labels on each tick. OnPaintBackground draws a diagonal gradient behind the
' controls. Setting Online recolours picVKK, and the primary screen width chosen at construction
' decides whether the small bar is used.
Imports System.Drawing.Printing
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics

Public Class cStatusleiste
    ''' <summary>
    ''' Filled lazily by getInstance, so every caller works with the same form and the same flag
    ''' state.
    ''' </summary>
    Private Shared _instance As cStatusleiste
    Private WithEvents _fadeTimer As Timer
    Private m_blinken As Boolean
    Private m_timer As Timer
    Private m_bBenutzer As Boolean
    Private m_grau As Boolean
    Private m_FehlerStehtAn As Boolean
    Private m_MeldungStehtAn As Boolean
    Private m_iHeight As Integer
    Private EsStandmalEinFehlerAn As Boolean

    Private _blinkStatus As Boolean
    Private _kleineStatusleiste As Boolean      ' Kleine Statusleiste (Zeigt nur die Zeit an)
    Private _fade As Boolean
    Private _isFading As Boolean
    Private _manuallyShown As Boolean           ' Eine Manuelle anzeige deaktiviert das ausblenden
    Private _fadeStep As Integer                ' Schrittweite des Fade-Effekts
    Private _bmpOff As Bitmap
    Private _calrozoWindowOnlyHardcopy As Boolean
    Private _screenBMP As Bitmap
    Private WithEvents _KeinFehlerMehrDa As Timer
    Private _online As Boolean
    Private _vkkError As Boolean
    Public ReadOnly Property BlinkStatus() As Boolean
        Get
            Return _blinkStatus
        End Get
    End Property
    Public ReadOnly Property isFading As Boolean
        Get
            Return _isFading
        End Get
    End Property

    Public Property MyBenutzerverwaltung As Boolean
        Get
            Return m_bBenutzer
        End Get
        Set(value As Boolean)
            m_bBenutzer = value
            HideMe()
        End Set
    End Property
    Public Property Online As Boolean
        Get
            Return _online
        End Get
        Set(value As Boolean)
            _online = value
            ' True returns picVKK to the system control colour and False paints it red, so the
            ' colour always follows the last value set.
            If value Then
                picVKK.BackColor = System.Drawing.SystemColors.Control
            Else
                picVKK.BackColor = System.Drawing.Color.Red
            End If

        End Set
    End Property
    Public Property MeldungStehtAn As Boolean
        Get
            Return m_MeldungStehtAn
        End Get
        Set(ByVal value As Boolean)
            m_MeldungStehtAn = value
            HideMe()
        End Set
    End Property
    Public Property FehlerStehtAn As Boolean
        Get
            Return m_FehlerStehtAn
        End Get
        Set(ByVal value As Boolean)
            m_FehlerStehtAn = value
            ' This flag is set nowhere else and is never set back to False, so once any error has
            ' been reported it stays True after FehlerStehtAn is cleared.
            If value Then EsStandmalEinFehlerAn = value
            Me.ShowMe()
            HideMe()

        End Set
    End Property
    Public Property Grau As Boolean
        Get
            Return m_grau
        End Get
        Set(ByVal value As Boolean)
            m_grau = value

        End Set
    End Property
    Private Sub New()
        InitializeComponent()
        _fade = True
        _blinkStatus = False

        _manuallyShown = False
        _fadeStep = 8

        ' The match is exact: a width of 320 selects the small bar, while any other width, such as
        ' 240 or 1920, selects the full bar.
        Select Case Screen.PrimaryScreen.Bounds.Width
            Case 320   ' Pocket PC
                _kleineStatusleiste = True
            Case Else   ' Pc
                _kleineStatusleiste = False
        End Select

    End Sub

    Public Property Blinken As Boolean
        Get
            Return m_blinken
        End Get
        Set(ByVal value As Boolean)
            m_blinken = value
            ' The flag is stored even when m_timer is Nothing, and the timer is switched only when
            ' it exists.
            If m_timer IsNot Nothing Then m_timer.Enabled = value


        End Set
    End Property


    ''' <summary>
    ''' The first call builds the form and runs InitializeComponent, and each later call returns
    ''' that same object.
    ''' </summary>
    Public Shared Function getInstance() As cStatusleiste
        If cStatusleiste._instance Is Nothing Then
            cStatusleiste._instance = New cStatusleiste()
        End If
        Return cStatusleiste._instance
    End Function

    Private Sub btnClicked(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub btnMouseEnter(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    Private Sub btnMouseLeave(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The time follows the current culture's long time format, but the date always uses the
        ' fixed two-digit day, month and four-digit year pattern with dots.
        lblTime.Text = Date.Now.ToLongTimeString
        lblDate.Text = Date.Now.ToString("dd.MM.yyyy")
    End Sub

    Private Sub cStatusleiste_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' The rectangle covers the whole client area, and ForwardDiagonal blends from the darker
        ' blue at the top-left to the light blue at the bottom-right.
        Dim r As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim c1 As Color = Color.FromArgb(120, 150, 190)
        Dim c2 As Color = Color.FromArgb(226, 237, 249)
        Dim b1 As New Drawing2D.LinearGradientBrush(r, c1, c2, Drawing2D.LinearGradientMode.ForwardDiagonal) ' Feiner Verlauf für Statusleiste
        e.Graphics.FillRectangle(b1, r)
        ' The brush holds a GDI resource, so it is released right after the one fill instead of on
        ' each collection.
        b1.Dispose()
    End Sub

    ''' <summary>
    ''' This overload also sets the width, while the two-argument form moves the bar and keeps its
    ''' current width.
    ''' </summary>
    Public Sub SetPosition(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)
        Me.Location = New Point(x, y)
        Me.Width = w
    End Sub

    Public Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        Me.Location = New Point(x, y)
    End Sub

    Private Sub HideMe()

    End Sub
    Private Sub ShowMe()

    End Sub

    Public Sub SetVisible(ByVal isVisible As Boolean)
        ' The flag and Visible always take the same value, so hiding the bar also clears its
        ' manually-shown state.
        _manuallyShown = isVisible
        Me.Visible = isVisible
    End Sub

    Private Sub FadeIn()

    End Sub
    Private Sub FadeOut()

    End Sub


    Private Sub _fadeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BlinkenEinAus(sender As Object, e As EventArgs)
        ' The value is read through the property and inverted, so each call flips the state. Two
        ' calls return it to where it started.
        _blinkStatus = Not BlinkStatus
    End Sub

    Private Sub PrintScreen(sender As Object, e As PrintPageEventArgs)

    End Sub
    Private Sub HardCopy()
    End Sub

    Private Sub _KeinFehlerMehrDa_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _KeinFehlerMehrDa.Tick

    End Sub


End Class
