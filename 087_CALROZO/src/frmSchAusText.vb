' Shows a modal choice dialog whose CPbAuswahl buttons each carry a value. A click, or a digit key
' 0 to 7 that matches a button's HotKey, stores that button's Wertigkeit in Wert and closes the
' dialog with OK, while Esc closes it with Cancel. Load saves the global RemoteBildSteuerungAus
' flag, forces it to True and starts a 100 ms timer that closes the dialog once
' glbEingabeDialogeSchliessen turns True. Both that timer path and Closing put the saved flag
' back.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
#End Region
Public Class frmSchAusText
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the value of ModGlobal.RemoteBildSteuerungAus captured in Load, which is restored when
    ''' the dialog closes.
    ''' </summary>
    Private m_RemoteBildSteuerungAus As Boolean
    Private WithEvents VonAussenSchliessenUeberwachung As Timer = New Timer
    Private m_Wert As Integer = 0
    Private m_Controls() As CPbAuswahl
    Private m_bIsTopLevel As Boolean = False
    Private m_Location As Point
    Private m_Rectangle As Rectangle

#Region "Konstruktor"
    ''' <summary>
    ''' Leaves m_Location at (0,0), so Load places the form at the desktop's top-left corner.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Public Sub New(ByRef Location As Point)
        MyBase.New()

        ' Kept here because Load overwrites Location with m_Location.
        m_Location = Location
        m_Rectangle.X = Location.X
        m_Rectangle.Y = Location.Y

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub
#End Region

#Region "Öffentliche Methoden (Interface)"

    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Location = New Point(x, y)
        m_Location = Me.Location
        m_Rectangle.X = x
        m_Rectangle.Y = y

    End Sub

#End Region

#Region "Öffentliche Eigenschaften (Interface)"

    Public Property Schalter() As CPbAuswahl()
        Get
            Return m_Controls
        End Get
        Set(ByVal value() As CPbAuswahl)
            m_Controls = value
        End Set
    End Property

    Public ReadOnly Property Wert() As Integer
        Get
            Return m_Wert
        End Get

    End Property


#End Region

#Region "Ereignissteuerung"

    ''' <summary>
    ''' Has no Handles clause, so it runs only for buttons attached to it with AddHandler, and
    ''' sender must be a CPbAuswahl.
    ''' </summary>
    Public Sub b_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim c As CPbAuswahl
        c = sender
        m_Wert = c.Wertigkeit
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmSchAusBild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stops the polling so that no tick fires during or after closing.
        VonAussenSchliessenUeberwachung.Enabled = False
        ModGlobal.RemoteBildSteuerungAus = m_RemoteBildSteuerungAus

    End Sub

    Private Sub frmSchAusText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Digits 0 to 7 match empty Cases and leave the Select to reach the button search below,
        ' while any other key except Esc returns at once.
        Select Case e.KeyChar.ToString

            Case "0"
            Case "1"
            Case "2"
            Case "3"
            Case "4"
            Case "5"
            Case "6"
            Case "7"
            Case ChrW(27)   ' Esc
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub

            Case Else
                Exit Sub
        End Select

        Dim NummerOK As Integer = CInt(e.KeyChar.ToString)
        If (NummerOK > -1 And NummerOK < 8) Then

            Dim c As Control
            Dim Bounton As CPbAuswahl

            ' Searches Me.Controls, not Schalter, and the first button whose HotKey equals the
            ' digit wins; for example, pressing 3 picks the button with HotKey 3. With no match
            ' the dialog stays open.
            For Each c In Me.Controls

                If TypeOf c Is CPbAuswahl Then

                    Bounton = c
                    If Bounton.HotKey = NummerOK Then
                        m_Wert = Bounton.Wertigkeit
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Exit For
                    End If
                End If
            Next
        End If

    End Sub
    Private Sub frmSchAusText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets the flag so that a close request left over from an earlier dialog does not close
        ' this one at the first timer tick.
        ModGlobal.glbEingabeDialogeSchliessen = False
        If MouseUnsichtbar Then ModAPIWrapper.ShowCursor(0)
        Me.Location = m_Location

        m_RemoteBildSteuerungAus = ModGlobal.RemoteBildSteuerungAus
        ModGlobal.RemoteBildSteuerungAus = True

        If Me.Left < 0 Then
            Me.Left = 0
        End If

        If Me.Top < 0 Then
            Me.Top = 0
        End If

        ' For example, with a desktop width of 800 and a form width of 300, a Left of 600 gives
        ' 900, which exceeds 800, so Left becomes 500.
        If (Me.Left + Me.Width > glb_DesktopW) Then Me.Left = glb_DesktopW - Me.Width
        If (Me.Top + Me.Height > glb_DesktopH) Then Me.Top = glb_DesktopH - Me.Height

        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub
    
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen = True Then
            VonAussenSchliessenUeberwachung.Enabled = False
            ModGlobal.RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

#End Region

End Class
