' Collects a line of text in a dialog: the constructors store the initial text, a length limit and
' a password flag, and OnLoad copies them into TextAnzeige after calling LangeSchlüssel. Typed
' characters are appended in KeyPress while the text is below the limit, and Backspace is handled
' separately in KeyUp. Mouse down and up only repaint the form, and OnPaint removes certain child
' controls when myKeyTable is set. From Load on, a timer polls cv.Schliessen and closes the dialog
' with OK once it holds non-blank text, and callers read the entered text through Zeichenfolge.
Imports CALROZO.ModGlobal
Imports CALROZO.ModVerwaltung
Imports System.Security.Permissions

Public Class frmAlpha
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
	End Sub
	
	''' <summary>
	''' Only stores the values, because TextAnzeige is configured from them in OnLoad; m_Passwort
	''' keeps its default False.
	''' </summary>
	Sub New(ByVal Text As String, ByVal MaxLänge As Integer)
		MyBase.New()
		InitializeComponent()
		m_Text = Text
		m_MaxLänge = MaxLänge
	End Sub
	
	''' <summary>
	''' With Passwort True, OnLoad masks the display with '*'.
	''' </summary>
	Sub New(ByVal Text As String, ByVal MaxLänge As Integer, ByVal Passwort As Boolean)
		MyBase.New()
		InitializeComponent()
		m_Text = Text
		m_MaxLänge = MaxLänge
		m_Passwort = Passwort
	End Sub

	Private m_RemoteBildSteuerungAus As Boolean
	Private FertischGeladen As Boolean
	'**********************************************************************
	'*****************************Variablen********************************
	'**********************************************************************

	'Datenbank Variablen
	'-------------------

	Private Table1 As String
	Private Table2 As String
	Private Table3 As String

    Private cShift As String
    Private cShiftFontsize As Single

	Private m_Text As String
	Private m_Passwort As Boolean
	Private m_MaxLänge As Integer
Dim spacebarStart, spacebarEnd, okIndex, okIndex2, ToggleIndex As Integer
Dim HochKant As Boolean

Dim buttonsPerRow As Integer
Dim buttonsPerColumn As Integer
Dim myFactor As Single
Dim TasteHeight As Integer

''' <summary>
''' Reads and writes TextAnzeige directly, so a value set before the form loads is replaced by
''' m_Text in OnLoad.
''' </summary>
Public Property Zeichenfolge() As String
	Get
		Zeichenfolge = TextAnzeige.Text
	End Get
	Set(ByVal Value As String)
		TextAnzeige.Text = Value
	End Set
End Property

''' <summary>
''' Picks the key grid from myKeyTable: 15 by 5 or 9 by 6, with the same factor of about 2.083 in
''' both cases.
''' </summary>
Private Sub TastenErstellen()

	If myKeyTable Then
		buttonsPerRow = 15 ' laut array buttonlabels()
		buttonsPerColumn = 5 ' laut array buttonlabels()    
		myFactor = 50 / 24
	Else
		buttonsPerRow = 9 ' laut array buttonlabels()
		buttonsPerColumn = 6 ' laut array buttonlabels()
		myFactor = 50 / 24
	End If
    BildfehlerVerhindern = False

End Sub

    Private Shared zoomFactor As Single = 1

	Private Sub Timer2_Tick( _
		ByVal sender As System.Object, _
		ByVal e As System.EventArgs _
	) Handles Timer2.Tick

		' Disables itself on the first tick, so the timer acts as a one-shot delay.
		Timer2.Enabled = False
		
	End Sub
	
	Private _pressedButtonText As String
	Public Sub exTasteGedrückt(ByVal taste As String)
		_pressedButtonText = taste
	End Sub

	' base font size of buttons
	Private _iKeyTable As Integer

#Region " Zoom and move "
	' original size of form
	Private m_originalSize As Size

	' end point of gesture
	Private m_gestureEndPoint As Point

	' store point when zooming started
	Private m_referencePoint As Point

	' track sizing state
	Private m_sizing As Boolean

	' track sizing state
	Private m_sizeChanged As Boolean

	' initial distance
	Private m_initZoomDist As Integer

	' form size for initial zoom
	Private m_zoomedTasteHeight As Integer

	' position before zoom
	Private m_xDiff As Integer
	Private m_yDiff As Integer

	' last update timestamp
	Private m_lastZoomRefresh As Date
	Private m_zoomTimespan As TimeSpan
#End Region
	' clicked button rect, to find out button with text
	Private _clickedButtonRect As Rectangle
	''' <summary>
	''' A non-zero saved height means a size is pending restore; resetting it to 0 makes the restore
	''' happen only once per saved size.
	''' </summary>
	Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
		MyBase.OnActivated(e)
		If m_sizing Then
			m_sizing = False
		End If

		' Debug.Assert is evaluated only in debug builds.
		System.Diagnostics.Debug.Assert(Not Me.WindowState = FormWindowState.Minimized)
		' get the original size of the form
		If m_originalSize.Height <> 0 Then
			WindowState = FormWindowState.Normal
			Me.Size = m_originalSize
			m_originalSize = New Size(0, 0)
		End If

		Me.BackgroundImage = Nothing
		Me.Invalidate(True)
	End Sub

	Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        FertischGeladen = False
        ' Errors are traced rather than rethrown, so the dialog still opens even if setup fails
        ' part way.
        Try
            Call LangeSchlüssel()

            Me.TextAnzeige.Text = m_Text
            Me.TextAnzeige.MaxLength = m_MaxLänge
            Me.TextAnzeige.PasswordChar = IIf(m_Passwort, "*", "")
            ' Selects the whole initial text so it appears highlighted when the dialog opens.
            Me.TextAnzeige.Select(0, Me.TextAnzeige.Text.Length)
        Catch ex As Exception
                Trace(ex.ToString())
        End Try
    End Sub

	Private _bmpKeyboard As Bitmap
	Private _bmpKeyboardLowerCase As Bitmap
	Private _bmpKeyboardSpecial As Bitmap
	
	Private _bmpZoom As Bitmap
    Private Sub frmNumerisch_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close, whatever the DialogResult.
        savekey(gitHome & "frmHardwareOptimiert", "bForm", True)

    End Sub

    Private Sub frmAlpha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' With a limit of 8 and 8 characters present, further keys are ignored. Backspace is
        ' excluded so its control character is not appended, since KeyUp removes a character
        ' instead.
        If Me.TextAnzeige.Text.Length < m_MaxLänge AndAlso e.KeyChar <> ControlChars.Back Then
            Me.TextAnzeige.Text += e.KeyChar

        End If
    End Sub

    Private Sub frmAlpha_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Back Then
            ' The length guard matters because Substring(0, -1) on empty text would throw.
            If Me.TextAnzeige.Text.Length > 0 Then
                Me.TextAnzeige.Text = Me.TextAnzeige.Text.Substring(0, Me.TextAnzeige.Text.Length - 1)
            End If
        End If
    End Sub

	'************************
	'Start Toggle Shift
	'************************
	Private Sub frmAlpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Mouse down and mouse up each force a repaint of the form.
        Call toggleCase()
    End Sub


	Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Call toggleCase()
    End Sub

    Private Sub toggleCase()
        '********************
        'Start Toggle Shift
        '********************
        'Invalidate form to redraw show or hide of keys
        Me.Invalidate()
    End Sub

    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String

    End Function

	Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            ' Exceptions raised while handling a window message are traced instead of propagating
            ' out of the message loop.
            MyBase.WndProc(m)
        Catch ex As Exception
            Trace(ex.ToString())
        End Try
    End Sub
	
	Private m_bIsTopLevel As Boolean

	''' <summary>
	''' Left empty so no background is erased before OnPaint runs.
	''' </summary>
	Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

	
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)
        Dummy()

        Try

            If myKeyTable Then

                If toggleIypo Then
                    clOk = clBlack
                End If

                Dim ii As Integer

                ' Iterates backwards because Remove shifts later indexes down: with 3 controls,
                ' removing index 2 still leaves 1 and 0 valid, whereas a forward loop would skip
                ' the control that slides into a removed slot.
                For ii = Me.Controls.Count - 1 To 0 Step -1
                    ' TypeName gives the runtime class name, so matching is by name string.
                    Select Case TypeName(Me.Controls(ii))
                        Case "frmModAlphaAuge", "rcButton"
                            Me.Controls.Remove(Me.Controls(ii))

                    End Select
                Next
            End If
        Catch ex As Exception
            Trace(ex.ToString())
        End Try

    End Sub
	
	Private Sub Timer1_Tick( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles Timer1.Tick

    End Sub

    Private Sub frmAlpha_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Polling for an external close request starts only once the form has loaded.
        Me.VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        ' The Nothing check must come first, because Trim on Nothing would throw; text made only
        ' of spaces is treated as no request.
        If Not cv.Schliessen Is Nothing Then
            If cv.Schliessen.Trim <> "" Then
                ' Setting DialogResult first lets a ShowDialog caller see OK before the form is
                ' closed and disposed.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
                Me.Dispose()
            End If
        End If
    End Sub

End Class
