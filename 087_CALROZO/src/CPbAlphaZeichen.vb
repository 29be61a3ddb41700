' A small button-like control that shows one text label over an effect background, painting
' everything into an off-screen bitmap and then copying it to the screen in one step. Properties
' only store values. Callers must call Aktualisieren, or otherwise invalidate the control, before
' a change becomes visible. The constructors set the size and scale the bold sans-serif font to
' the height. Pressing the mouse sets an inset flag and repaints, and releasing it clears the
' flag. When the border style is 2, that flag chooses which Draw3DBorder variant is drawn, so the
' control looks pressed while held.
Partial Public Class CPbAlphaZeichen
	Inherits CSteuerelement


	''' <summary>
	''' Copied into BackColor at the start of every paint, so setting BackColor directly is
	''' overwritten on the next repaint.
	''' </summary>
	Private m_Hintergrundfarbe As Color = Color.Wheat
	Private m_Text As String
	Private m_Schriftart As Font
	Private m_Vordergrund As Color = Color.Black
	Private m_Zeichen As String
	Private m_bMouseDown As Boolean
	''' <summary>
	''' 0 centres the text, 1 puts it 2 px from the left, 2 puts it 2 px from the right. Any other
	''' value leaves the x position at 0.
	''' </summary>
	Private m_Ausrichtung As Integer = 0
	''' <summary>
	''' 0 draws no frame, 1 always draws Draw3DBorder variant 0, and 2 switches variant with
	''' m_Inset. Any other value draws no frame.
	''' </summary>
	Private m_Border As Integer = 0
	''' <summary>
	''' True only between OnMouseDown and OnMouseUp. OnPaint reads it only when the border style is
	''' 2.
	''' </summary>
	Private m_Inset As Boolean = False


	''' <summary>
	''' The property setters do not repaint, so this invalidation is what makes new colours, text or
	''' alignment appear.
	''' </summary>
	Public Overrides Sub Aktualisieren()
		Me.Invalidate()
	End Sub


	Public Property Ausrichtung() As Integer
		Get
			Return Me.m_Ausrichtung
		End Get
		Set(ByVal Value As Integer)
			m_Ausrichtung = Value
		End Set
	End Property

	Public Property Border() As Integer
		Get
			Return m_Border
		End Get
		Set(ByVal Value As Integer)
			m_Border = Value
		End Set
	End Property

	Public Property Zeichen() As String
		Get
			Return m_Zeichen
		End Get
		Set(ByVal Value As String)
			m_Zeichen = Value
		End Set
	End Property

	Public Property Schriftart() As Font
		Get
			Return m_Schriftart
		End Get
		Set(ByVal Value As Font)
			m_Schriftart = Value
		End Set
	End Property

	Public Property Vordergrund() As Color
		Get
			Return m_Vordergrund
		End Get
		Set(ByVal Value As Color)
			m_Vordergrund = Value
		End Set
	End Property

	Public Property Hintergrundfarbe() As Color
		Get
			Return m_Hintergrundfarbe
		End Get
		Set(ByVal Value As Color)
			m_Hintergrundfarbe = Value
		End Set
	End Property

	''' <summary>
	''' This is the string OnPaint measures and draws. Zeichen is stored separately and the
	''' constructors also copy it into Text.
	''' </summary>
	Public Property Feldtext() As String
		Get
			Return m_Text
		End Get
		Set(ByVal Value As String)
			m_Text = Value
		End Set
	End Property

	Public Sub New()
		Me.Size = New Size(24, 24)
		Me.m_Schriftart = New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)
		Me.Effects = Effekt_EingabeDialog
	End Sub


	Public Sub New(ByVal Zeichen As String)
		Me.Zeichen = Zeichen
		Me.Feldtext = Zeichen
		Me.Text = Zeichen
		Me.Size = New Size(26, 26)
		Me.m_Schriftart = New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)
		Me.Effects = Effekt_EingabeDialog
	End Sub


	Public Sub New(ByVal Zeichen As String, ByVal Größe As Size)
		Me.Zeichen = Zeichen
		Me.Feldtext = Zeichen
		Me.Text = Zeichen
		Me.Size = Größe
		' The font is 16 at a height of 28 and grows linearly with the height. For example, a
		' height of 42 gives 42 / 28 * 16 = 24.
		Dim sSchriftgröße As Single = Größe.Height / 28 * 16
		Me.m_Schriftart = New Font(FontFamily.GenericSansSerif, sSchriftgröße, FontStyle.Bold)
		Me.Effects = Effekt_EingabeDialog
	End Sub


	''' <summary>
	''' Here Zeichen goes into Text while Feldtext, the drawn label, can differ, for example a key
	''' character with a longer caption.
	''' </summary>
	Public Sub New(ByVal Zeichen As String, ByVal Text As String, ByVal Größe As Size)
		Me.Zeichen = Zeichen
		Me.Feldtext = Text
		Me.Text = Zeichen
		Me.Size = Größe
		Dim sSchriftgröße As Single = Größe.Height / 28 * 16
		Me.m_Schriftart = New Font(FontFamily.GenericSansSerif, sSchriftgröße, FontStyle.Bold)
		Me.Effects = Effekt_EingabeDialog
	End Sub

#Region " Private Member "
#Region " OnPaint "


	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

		Dim Buffer As Drawing.Bitmap = Nothing
		Dim g As Drawing.Graphics = Nothing
		Dim brush As Drawing.SolidBrush
		Dim LightPen As Drawing.Pen = Nothing
		Dim DarkPen As Drawing.Pen = Nothing
		DarkPen = Nothing
		brush = Nothing

		Try

			' Everything is composed here first and copied once at the end, so the screen never
			' shows a half-drawn state.
			Buffer = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
			g = Graphics.FromImage(Buffer)

			' The colours are pushed onto the control before DrawEffect, which receives the
			' control itself.
			Me.BackColor = Hintergrundfarbe
			Me.ForeColor = Vordergrund
			DrawEffect(Me, g)

			LightPen = New Drawing.Pen(SystemColors.ControlLight)

			DarkPen = New Drawing.Pen(SystemColors.ControlDark)


			Dim pointText As New Point
			pointText = Point.Empty
			Dim sText As String = m_Text
			Dim fText As Font = m_Schriftart
			Dim intposX, intposY As Integer

			Select Case m_Ausrichtung
				'Zentriert
				Case 0
					' The Single result is rounded when stored in the Integer. For example, width
					' 26 with text 14.5 wide gives 5.75, which is stored as 6.
					intposX = (Me.Width - g.MeasureString(sText, fText).Width) / 2

					'Linksbündig
				Case 1
					intposX = 2

					'Rechtsbündig
				Case 2
					intposX = Me.Width - g.MeasureString(sText, fText).Width - 2
			End Select

			' Vertical centring applies to every alignment.
			intposY = (Me.Height - g.MeasureString(sText, fText).Height) / 2

			'Text schreiben
			brush = New Drawing.SolidBrush(m_Vordergrund)

			g.DrawString(sText, fText, brush, intposX, intposY)

			'Rahmen
			Select Case m_Border
				'Kein Rahmen
				Case 0

				Case 1
					Draw3DBorder(Me, g, 0)
				Case 2
					' While pressed, the same variant as border 1 is drawn, and otherwise variant
					' 1, which gives the pressed and released looks.
					If m_Inset Then
						Draw3DBorder(Me, g, 0)
					Else
						Draw3DBorder(Me, g, 1)
					End If
			End Select

			' copy the complete graphic to the image onto the form
			e.Graphics.DrawImage(Buffer, 0, 0)

		Catch ex As Exception

		Finally

			' The buffer can be released here because DrawImage has already copied it to the
			' screen.
			If (Buffer IsNot Nothing) Then
				Buffer.Dispose()
				Buffer = Nothing
			End If

			If (g IsNot Nothing) Then
				g.Dispose()
				g = Nothing
			End If

			If (LightPen IsNot Nothing) Then
				LightPen.Dispose()
				LightPen = Nothing
			End If
			If (DarkPen IsNot Nothing) Then
				DarkPen.Dispose()
				DarkPen = Nothing
			End If

			If (brush IsNot Nothing) Then
				brush.Dispose()
				brush = Nothing
			End If

		End Try

	End Sub
#End Region
#Region " MouseDown "


	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

		' The flag is set before the base call, so MouseDown handlers run after the repaint has
		' been requested.
		m_Inset = True
		Invalidate()
		MyBase.OnMouseDown(e)


	End Sub
#End Region
#Region " MouseUp "


	Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
		m_Inset = False
		Invalidate()
		MyBase.OnMouseUp(e)


	End Sub
#End Region

	''' <summary>
	''' Left empty so the background is not erased before OnPaint covers the whole area from the
	''' buffer, which avoids flicker.
	''' </summary>
	Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
	End Sub

#End Region

End Class
