' A PictureBox that draws either centred text or a symbol over a background, with a two-tone frame
' drawn on every paint. When Effects is non-zero, the background comes from DrawEffectNew rendered
' as a strip one pixel wide and as tall as the control. That strip is stored in the shared
' EffectHash under a key of height, colours and effect, and then stretched across the control.
' Later controls with the same key reuse the stored strip. Symbol may be a Bitmap, scaled into the
' inner area, or an AlphaImaging.IImage, drawn through a device context. The properties only store
' values and do not repaint.
Imports System.Drawing.Imaging

Public Class CPbAuswahl
	Inherits System.Windows.Forms.PictureBox


	Private m_Hintergrundfarbe As Color
	Private m_Symbol As Object
	Private m_AlsSymbol As Boolean
	Private m_Text As String
	Private m_Schriftart As Font
	Private m_Vordergrund As Color
	Private m_Wertigkeit As Integer
	Private m_HotKey As Integer
	''' <summary>
	''' 0 means a plain background colour. Any other value is converted to FieldEffect for the
	''' cached effect strip.
	''' </summary>
	Private m_Effects As Integer
	Private flag As Boolean


#Region " Properties "
	Public Property Wertigkeit() As Integer
		Get
			Return m_Wertigkeit
		End Get
		Set(ByVal Value As Integer)
			m_Wertigkeit = Value
		End Set
	End Property

	Public Property HotKey() As Integer
		Get
			Return m_HotKey
		End Get
		Set(ByVal Value As Integer)
			m_HotKey = Value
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

	Public Property AlsSymbol() As Boolean
		Get
			Return m_AlsSymbol
		End Get
		Set(ByVal Value As Boolean)
			m_AlsSymbol = Value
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

	Public Property Feldtext() As String
		Get
			Return m_Text
		End Get
		Set(ByVal Value As String)
			m_Text = Value
		End Set
	End Property

	Public Property Symbol() As Object
		Get
			Return m_Symbol
		End Get
		Set(ByVal Value As Object)
			m_Symbol = Value
		End Set
	End Property

	Public Property Effects() As Integer
		Get
			Return m_Effects
		End Get
		Set(ByVal Value As Integer)
			m_Effects = Value
		End Set
	End Property

#End Region


#Region " Constructors "


#End Region

#Region " Private Member "
#Region " OnPaint "


	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

		Dim DarkGrayPen As New Pen(SystemColors.WindowFrame)
		Dim LightPen As New Pen(SystemColors.ControlLight)
		Dim DarkPen As New Pen(SystemColors.ControlDark)


		' With no effect, the control relies on the PictureBox background painted from BackColor.
		' Otherwise the effect bitmap covers the whole client area.
		If Effects = 0 Then
			Me.BackColor = Hintergrundfarbe
		Else
			DrawEffect(e.Graphics)
		End If

		' The frame is a dark rectangle one pixel short on the right and bottom, light lines along
		' the inner top and left, and WindowFrame lines on the outer right and bottom edges.
		e.Graphics.DrawRectangle(DarkPen, 0, 0, Bounds.Width - 2, Bounds.Height - 2)
		e.Graphics.DrawLine(LightPen, 1, 1, Width - 3, 1)
		e.Graphics.DrawLine(LightPen, 1, 1, 1, Height - 3)
		e.Graphics.DrawLine(DarkGrayPen, 0, Height - 1, Width - 1, Height - 1)
		e.Graphics.DrawLine(DarkGrayPen, Width - 1, 0, Width - 1, Height - 1)
		DarkGrayPen.Dispose()
		DarkPen.Dispose()
		LightPen.Dispose()

		If Not m_AlsSymbol Then

			Dim pointText As New Point
			pointText = Point.Empty
			Dim brush As SolidBrush = Nothing
			Dim sText As String = m_Text
			Dim fText As Font = m_Schriftart
			Dim intposX, intposY As Integer

			' The text is centred both ways, and the Single offsets are rounded into Integers.
			intposX = (Me.Width - e.Graphics.MeasureString(sText, fText).Width) / 2
			intposY = (Me.Height - e.Graphics.MeasureString(sText, fText).Height) / 2


			'Text schreiben
			brush = New SolidBrush(m_Vordergrund)
			e.Graphics.DrawString(sText, fText, brush, intposX, intposY)
			brush.Dispose()

		Else

			' Select Case True takes the first type test that matches. A Symbol of any other type,
			' or Nothing, draws no image over the frame.
			Select Case True

				Case TypeOf Symbol Is Bitmap
					Dim myImgAttr As New ImageAttributes
					Dim myBitmap As Bitmap = CType(Symbol, Bitmap)
					' The bitmap is scaled to the area inside a 2 px margin. For example, a 32x32
					' control draws it into 28x28 at (2, 2).
					Dim destPoints As Rectangle = New Rectangle(2, 2, Width - 4, Height - 4)
					Dim sourcePoints As New Rectangle(0, 0, myBitmap.Width, myBitmap.Height)
					e.Graphics.DrawImage(myBitmap, destPoints, sourcePoints, GraphicsUnit.Pixel)
					myBitmap = Nothing


				Case TypeOf Symbol Is AlphaImaging.IImage
					' Draw the image into our DC
					Dim hdc As IntPtr = e.Graphics.GetHdc()
					Dim RECT As Rectangle = New Rectangle(2, 2, Width - 2, Height - 2)
					CType(Symbol, AlphaImaging.IImage).Draw(hdc, RECT, IntPtr.Zero)
					e.Graphics.ReleaseHdc(hdc)
			End Select
		End If

	End Sub
#End Region


#End Region
	Private Sub DrawEffect(ByRef g As Graphics)

		If Effects = 0 Then
			g.FillRectangle(New SolidBrush(Hintergrundfarbe), 0, 0, Me.Width, Me.Height)
		Else
			Dim iWidth As Integer = Width
			Dim iHeight As Integer = Height
			Dim cBackcolor As Color = Hintergrundfarbe
			Dim cForecolor As Color = Vordergrund
			Dim eEffect As FieldEffect = Effects

			Dim sHash As String = ""

			' Width is not part of the key because the strip is one pixel wide and stretched
			' horizontally. Only controls with the same height, both ARGB colours and the same
			' effect share a bitmap.
			sHash = iHeight.ToString + ":" + Hex(cBackcolor.ToArgb()) + ":" + Hex(cForecolor.ToArgb()) + ":" + eEffect.ToString

			If EffectHash.Count > 0 And EffectHash.ContainsKey(sHash) Then
				DrawStretchedImage(g, CType(EffectHash.Item(sHash), Bitmap), 0, 0, Width, Height)
			Else
				' This bitmap is not disposed because it stays in EffectHash and is drawn again
				' for every later match.
				Dim Buffer As Bitmap = New Bitmap(1, iHeight, Imaging.PixelFormat.Format32bppRgb)
				Dim g2 As Graphics = Graphics.FromImage(Buffer)
				DrawEffectNew(g2, eEffect, 0, 0, 1, iHeight, cBackcolor, cForecolor)
				g2.Dispose()
				DrawStretchedImage(g, Buffer, 0, 0, Width, Height)
				' The ContainsKey check above keeps Add from meeting a duplicate key.
				EffectHash.Add(sHash, Buffer)
			End If

		End If
	End Sub

End Class
