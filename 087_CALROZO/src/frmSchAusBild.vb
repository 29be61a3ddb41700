' Modal picker dialog that returns a chosen value in Wert. A click on a CPbAuswahl or
' integer-tagged PictureBox, or a digit key 0–7 matching a button's HotKey, sets the value and
' closes with OK; Esc closes with Abort. Load saves the global RemoteBildSteuerungAus and forces
' it True, and Closing restores it. A timer polls glbEingabeDialogeSchliessen so outside code can
' abort the dialog.
Option Strict Off
Option Explicit On 
Public Class frmSchAusBild
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The position is stored here but only applied and clamped to the desktop in Load.
    ''' </summary>
    Public Sub New(ByRef Location As System.Drawing.Point)
        MyBase.New()
        m_Location = Location
        InitializeComponent()
    End Sub

    Private m_Location As System.Drawing.Point
    Private m_RemoteBildSteuerungAus As Boolean
    Public Property Schalter() As CPbAuswahl()
        Get
            Return m_Controls
        End Get
        Set(ByVal Value As CPbAuswahl())
            m_Controls = Value
        End Set
    End Property


    Public ReadOnly Property Wert() As Integer
        Get
            Return m_Wert
        End Get
    End Property

    ''' <summary>
    ''' A PictureBox whose Tag is not an Integer still returns OK, with m_Wert keeping its previous
    ''' value (0 initially).
    ''' </summary>
    Public Sub b_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is CPbAuswahl Then

            Dim o As CPbAuswahl = sender
            m_Wert = o.Wertigkeit
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ElseIf TypeOf sender Is PictureBox Then
            Dim p As PictureBox = sender
            Dim i As Integer = 0
            If Not p.Tag Is Nothing Then
                If TypeOf p.Tag Is Integer Then
                    m_Wert = p.Tag
                End If
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private m_Wert As Integer = 0
    Private m_Controls As CPbAuswahl()

    ''' <summary>
    ''' Stopping the timer keeps a late tick from acting on a closed form.
    ''' </summary>
    Private Sub frmSchAusBild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        VonAussenSchliessenUeberwachung.Enabled = False
        RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
    End Sub

    Private Sub frmSchAusBild_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar.ToString
            ' Digits fall through to the hotkey search; any other key is ignored.
            Case "0", "1", "2", "3", "4", "5", "6", "7"
            Case Chr(27)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Exit Sub
            Case Else
                Exit Sub
        End Select

        ' drücke evtl. fest verdrahteten Button in der Tasktab!
        Dim i As Integer
        ' Option Strict Off lets the one-character string convert implicitly, e.g. "3" becomes 3.
        i = e.KeyChar.ToString

        If i > -1 And i < 8 Then
            ' This scans Me.Controls, not the Schalter array; the first matching HotKey wins, and
            ' no match leaves the dialog open.
            For Each Schalter As Control In Me.Controls
                If TypeOf Schalter Is CPbAuswahl Then
                    Dim o As CPbAuswahl = Schalter
                    If o.HotKey = i Then
                        m_Wert = o.Wertigkeit
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub frmSchAusBild_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the flag keeps an earlier close request from aborting this dialog on the first
        ' tick.
        glbEingabeDialogeSchliessen = False
        If MouseUnsichtbar Then
            Call ShowCursor(0)
        End If
        Me.Location = m_Location
        Me.TopMost = True

        Me.BackColor = Color.LightYellow
        m_RemoteBildSteuerungAus = RemoteBildSteuerungAus
        RemoteBildSteuerungAus = True
        ' wenn formular auserhalb sichtbarenbereich dann verschieben
        If Me.Left < 0 Then Me.Left = 0
        If Me.Top < 0 Then Me.Top = 0
        ' Example: desktop width 1024, form width 300, Left 900 gives Left 724.
        If Me.Left + Me.Width > glb_DesktopW Then Me.Left = glb_DesktopW - Me.Width
        If Me.Top + Me.Height > glb_DesktopH Then Me.Top = glb_DesktopH - Me.Height
        ' Polls every 100 ms for an outside close request.
        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            VonAussenSchliessenUeberwachung.Enabled = False
            RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub
End Class
