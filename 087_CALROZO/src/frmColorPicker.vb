' Shows a palette of fifteen coloured panels and writes the colour of the clicked panel into a
' line-colour entry in DiagrammHelper, then closes. The caller must set DiagrammHelper.Segment and
' DiagrammHelper.farbauswahl before showing the form, since every click handler uses them as
' indices. The panels are coloured in Load, and each click handler stores the same red, green and
' blue triple, so both places must change together. Closing the form without a click leaves the
' stored colour unchanged.
Option Strict Off
Option Explicit On 
Public Class frmColorPicker
	Dim qbFarben() As Integer = {0, 8388608, 32768, 8421376, 128, 8388736, 32896, 12632256, 8421504, 16711680, 65280, 16776960, 255, 16711935, 65535, 16777215}

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Paints the palette and asks for the window to be placed topmost, so the picker stays above
	''' the chart window while a colour is chosen.
	''' </summary>
	Private Sub Farbauswahlfenster_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' When the shared MouseUnsichtbar flag is set, ShowCursor is called with 0 as the form
		' opens, and nothing in this form calls it again.
		If MouseUnsichtbar Then
			ShowCursor(0)
		End If

		' Each triple here must match the RGB call in the same panel's click handler, or the panel
		' would show a different colour from the one saved.
		With Panel1
			.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
		End With
		With Panel2
			.BackColor = Color.FromArgb(255, 0, 0)
		End With
		With Panel3
			.BackColor = Color.FromArgb(0, 0, 255)
		End With
		With Panel4
			.BackColor = Color.FromArgb(150, 0, 0)
		End With
		With Panel5
			.BackColor = Color.FromArgb(150, 150, 0)
		End With
		With Panel6
			.BackColor = Color.FromArgb(150, 150, 150)
		End With
		With Panel7
			.BackColor = Color.FromArgb(0, 150, 150)
		End With
		With Panel8
			.BackColor = Color.FromArgb(0, 0, 150)
		End With
		With Panel9
			.BackColor = Color.FromArgb(100, 100, 100)
		End With
		With Panel10
			.BackColor = Color.FromArgb(0, 0, 0)
		End With
		With Panel11
			.BackColor = Color.FromArgb(255, 255, 0)
		End With
		With Panel12
			.BackColor = Color.FromArgb(255, 128, 0)
		End With
		With Panel13
			.BackColor = Color.FromArgb(111, 222, 111)
		End With
		With Panel14
			.BackColor = Color.FromArgb(222, 111, 222)
		End With
		With Panel15
			.BackColor = Color.FromArgb(150, 100, 50)
		End With

		' Passes the form's own position with zero width and height, plus the flag value 3 (0 Or 2
		' Or 1), together with HWND_TOPMOST.
		Call SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 0 Or &H2 Or &H1)

	End Sub
	'---------------------------------------------------------------------------------------
	' Procedure : Panel1_Click
	' DateTime  : 09.02.2006 09:00
	' Purpose   : Auswahl der Farbe
	' Parameter : eventSender As System.Object, eventArgs As System.EventArgs
	'---------------------------------------------------------------------------------------
	Private Sub Panel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel1.Click
		' RGB packs the triple as red + green*256 + blue*65536, a different layout from a Color
		' value, so the saved line colour is an Integer in that format. Segment selects the
		' DBReportINI record and farbauswahl selects the line inside it. Either one out of range
		' makes the assignment throw before the form closes.
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(0, 255, 0)
		' Closing right after the assignment means one click both picks the colour and ends the
		' dialog, so there is no separate confirmation.
		Me.Close()
	End Sub
	Private Sub Panel2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel2.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(255, 0, 0)
		Me.Close()
	End Sub
	Private Sub Panel3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel3.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(0, 0, 255)
		Me.Close()
	End Sub
	Private Sub Panel4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel4.Click
		' Same pattern for the dark red panel: the triple 150, 0, 0 is stored as 150.
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(150, 0, 0)
		Me.Close()
	End Sub
	Private Sub Panel5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel5.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(150, 150, 0)
		Me.Close()
	End Sub
	Private Sub Panel6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel6.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(150, 150, 150)
		Me.Close()
	End Sub
	Private Sub Panel7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel7.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(0, 150, 150)
		Me.Close()
	End Sub
	Private Sub Panel8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel8.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(0, 0, 150)
		Me.Close()
	End Sub
	Private Sub Panel9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel9.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(100, 100, 100)
		Me.Close()
	End Sub
	Private Sub Panel10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel10.Click
		' Black packs to 0, which is stored like any other colour.
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(0, 0, 0)
		Me.Close()
	End Sub
	Private Sub Panel11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel11.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(255, 255, 0)
		Me.Close()
	End Sub
	Private Sub Panel12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel12.Click
		' Worked value: RGB(255, 128, 0) = 255 + 128*256 = 33023.
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(255, 128, 0)
		Me.Close()
	End Sub
	Private Sub Panel13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel13.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(111, 222, 111)
		Me.Close()
	End Sub
	Private Sub Panel14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel14.Click
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(222, 111, 222)
		Me.Close()
	End Sub
	Private Sub Panel15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Panel15.Click
		' The last panel follows the same rule: its triple must match Panel15's BackColor in Load.
		DiagrammHelper.DBReportINI(DiagrammHelper.Segment).linecolor_(DiagrammHelper.farbauswahl) = RGB(150, 100, 50)
		Me.Close()
	End Sub
End Class
