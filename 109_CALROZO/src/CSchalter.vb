' Defines a switch-style control on top of CSteuerelement whose members all have fixed behaviour.
' The Boolean properties TouchClicked, Blinken, InDenHindergrund, AlsSymbol and Darstellung_3D
' always read True. Every other property getter has no body and so yields its type's default, and
' every setter discards its value. The painting, mouse, click, focus and refresh overrides have
' empty bodies and never call MyBase, so no base implementation runs for them; only the
' constructors and Dispose reach the base class. Option Strict Off permits implicit narrowing
' conversions and late binding throughout the class.
Option Strict Off
Imports CALROZO.ModGlobal

Public Class CSchalter
    Inherits CSteuerelement

	' Für Klick per TouchScreen ( MouseDown simulieren )
	Protected bMouseDown As Boolean

	Private m_PVAdresseDarstellung As PVADR
	Private m_iMaxIndex As Short
	Protected m_Blinken As Boolean
	Private m_bHintergrundbildAnpassen As Boolean
	Private m_bAusFile As Boolean
	Private m_Textparameter As Integer()
	Private m_Schriftarten As String()
	Private m_Schriftgrößen As Integer()
	Private m_Feldtexte As String(,)
	Private m_Hintergrundfarben As Color()
	Private m_Vordergrundfarben As Color()
	Private m_bDarstellung3D As Boolean
	Private m_Symbole As Object()
	Private m_Animations As String()
	Private m_iSprache As Short
	Private m_iAusrichtung As Short
	Private m_Hintergrundbild As Bitmap
	Private m_Felder As ArrayList
	Private m_bAlsSymbol As Boolean
	Private m_iArrayItem As Integer
	Public m_bInitialized As Boolean
	Private m_bInDenHintergrund As Boolean
	Private m_bFokussiert As Boolean
	Private m_LetzteMausArgs As MouseEventArgs
	Private m_bGedrückt As Boolean
	Private m_ParentControl As Control
	Private m_Bitmap As Bitmap
	Private m_iZustand As Integer

	Public Property TouchClicked() As Boolean
		'UPGRADE_NOTE: Value wurde aktualisiert. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		Get
			' Always True; the setter below ignores its value, so assigning False does not change
			' later reads.
			Return True

		End Get
		Set(Value As Boolean)
		End Set
	End Property

	''' <summary>
	''' The getter has no body and returns Nothing, and the setter discards its value, so Text reads
	''' back as Nothing whatever was assigned.
	''' </summary>
	Public Overrides Property Text() As String
		Get

		End Get
		Set(Value As String)

		End Set
	End Property

	Public Overrides Property Hintergrundbild() As Bitmap
		Get

		End Get
		Set(Value As Bitmap)

		End Set
	End Property
	Public Property PVAdresse_Darstellung() As PVADR
		Get
		End Get
		Set(Value As PVADR)

		End Set
	End Property

	''' <summary>
	''' Always True, so derived classes that read this base value see blinking as on unless they
	''' override it.
	''' </summary>
	Public Overridable ReadOnly Property Blinken() As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides Property FüNull() As Byte
		Get

		End Get
		Set(Value As Byte)

		End Set
	End Property

	Public Property InDenHindergrund() As Boolean
		Get
			Return True
		End Get
		Set(value As Boolean)
		End Set
	End Property

	Public Property Symbole() As Object()
		Get

		End Get
		Set(Value As Object())

		End Set
	End Property

	Public Property Animations() As String()
		Get
		End Get
		Set(value As String())
		End Set
	End Property

	Public Property Feldtexte() As String(,)
		Get

		End Get
		Set(Value As String(,))

		End Set
	End Property

	Public Property AlsSymbol() As Boolean
		Get
			Return True
		End Get
		Set(Value As Boolean)

		End Set
	End Property

	Public Property Textparameter() As Integer()
		Get

		End Get
		Set(Value As Integer())

		End Set
	End Property
	Public Property Hintergrundfarben() As Color()
		Get

		End Get
		Set(Value As Color())

		End Set
	End Property

	Public Property Vordergrundfarben() As Color()
		Get

		End Get
		Set(Value As Color())

		End Set
	End Property

	Public Property Darstellung_3D() As Boolean
		Get
			Return True
		End Get
		Set(Value As Boolean)

		End Set
	End Property

	Public Property Sprache() As Integer
		Get
		End Get
		Set(Value As Integer)

		End Set
	End Property

	Public Property Schriftgrößen() As Integer()
		Get

		End Get
		Set(Value As Integer())

		End Set
	End Property

	Public Property Schriftarten() As String()
		Get
		End Get
		Set(Value As String())

		End Set
	End Property

	Public Property Ausrichtung() As Integer
		Get
		End Get
		Set(Value As Integer)

		End Set
	End Property

	''' <summary>
	''' InitValue is never read, so this overload behaves exactly like the parameterless constructor
	''' below.
	''' </summary>
	Public Sub New(ByVal InitValue As Decimal)
		MyBase.New()

	End Sub

	Public Sub New()
		MyBase.New()

	End Sub

	Public Overridable Sub BlinkzustandWechseln()

	End Sub

	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Protected Overridable Sub BlinkenEinAus(ByVal EinAus As Boolean)
	End Sub

	''' <summary>
	''' The four GetFont properties return defaults: Nothing for the name, 0 for the size and the
	''' style integer, and FontStyle.Regular (value 0) for the style.
	''' </summary>
	Public ReadOnly Property GetFontName As String

		Get

		End Get

	End Property

	Public ReadOnly Property GetFontStyleInteger As Integer
		Get

		End Get
	End Property

	Public ReadOnly Property GetFontStyle As FontStyle
		Get

		End Get
	End Property

	Public ReadOnly Property GetFontSize As Integer
		Get

		End Get
	End Property

	''' <summary>
	''' Both font functions return Nothing, so any caller must handle a null Font before drawing
	''' with it.
	''' </summary>
	Public Function HoleErsatzSchriftart() As System.Drawing.Font

	End Function

	Public Function HoleSchriftart() As System.Drawing.Font

	End Function

	Public Overridable Sub PaintParent(ByRef m_Bitmap As Bitmap)

	End Sub

	'*******************************************************************************************************************
	Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
	End Sub

	''' <summary>
	''' Without a MyBase.OnPaint call, the Paint event is not raised and nothing is drawn for this
	''' control.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

	End Sub

	''' <summary>
	''' Without a MyBase call, neither MouseDown nor MouseUp is raised from these overrides.
	''' </summary>
	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

	End Sub

	Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)


	End Sub

	''' <summary>
	''' ProcessDownEvent and ProcessUpEvent ignore e and skip CSteuerelement's implementations.
	''' </summary>
	Public Overrides Sub ProcessDownEvent(e As MouseEventArgs)
	End Sub

	Public Overrides Sub ProcessUpEvent(e As MouseEventArgs)

	End Sub

	''' <summary>
	''' Forwards disposing unchanged so the base class releases its own resources; this class adds
	''' no cleanup.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)

	End Sub

	''' <summary>
	''' The Click event is not raised, because MyBase.OnClick is not called.
	''' </summary>
	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)


	End Sub


	Private Sub _Zeichnen()

	End Sub


	Private Sub _inhaltAuswerten(ByVal inhalt As String)

	End Sub
	Public Property ArrayItem() As Integer

		Get

		End Get
		Set(ByVal Value As Integer)

		End Set
	End Property
	''' <summary>
	''' Refreshing does nothing here, and the base Aktualisieren is not run.
	''' </summary>
	Public Overrides Sub Aktualisieren()

	End Sub

	''' <summary>
	''' Without MyBase.OnLostFocus, the LostFocus event is not raised for this control.
	''' </summary>
	Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)


	End Sub

	''' <summary>
	''' The empty body returns 0 for any array, including Nothing.
	''' </summary>
	Protected Overrides Function IndexSetzen(arr As System.Array) As Short


	End Function
	''' <summary>
	''' Also returns 0, whatever array or dimension is passed.
	''' </summary>
	Protected Overrides Function IndexSetzen(arr As System.Array, ByVal dimension As Integer) As Short


	End Function
End Class
