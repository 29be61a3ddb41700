' Shows a message box with up to three buttons and an optional symbol, and reports the pressed
' button by writing a number into a VDF entry. A caller sets up and shows the box through
' MeldeFenster. MeldeFenster sizes the label and form to the wrapped message, lays out the
' buttons, loads the symbol and stores the VDF indexes in MeBoGr and MeBoPV. The click, Enter and
' Esc handlers later read those indexes, write 1, 2, 3 or 10, and hide the form instead of closing
' it, so the same instance is reused. While the box is visible, GotFocus and Timer1 keep it
' topmost, and MeldeFensterClose drops that state before hiding.
Imports System.IO
Public Class frmMeldeBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Row and column into VDF for the answer; if either is negative, no answer is written. Set
    ''' only in MeldeFenster.
    ''' </summary>
    Private MeBoGr As Short
    Private MeBoPV As Short
    ''' <summary>
    ''' True when the caller added 10 to the button count, which lets Esc close the box with answer
    ''' 10.
    ''' </summary>
    Private MeESC As Boolean
    Dim bmpMSGBOXICON As Bitmap
    ''' <summary>
    ''' Stream the current symbol bitmap was built from. It stays open while that bitmap is in use,
    ''' because a GDI+ Bitmap made from a stream reads from it for its lifetime. It is disposed when
    ''' a new symbol replaces it.
    ''' </summary>
    Dim streamMSGBOXICON As Stream

    ''' <summary>
    ''' MeBoFu is the button count 0 to 3, plus 10 to allow Esc; for example, 12 gives two buttons
    ''' and Esc. MeBoSymb 1 to 4 picks a symbol, and any other value keeps the previous one. Pass -1
    ''' as MeBoGrNR or MeBoPvNr to get no answer written. Any exception is caught and discarded, so
    ''' a failure midway leaves the box partly set up.
    ''' </summary>
    Public Sub MeldeFenster(ByVal MeBoTitel As String, _
                            ByVal MeBoMeld As String, _
                            ByVal MeBoTxtB1 As String, _
                            ByVal MeBoTxtB2 As String, _
                            ByVal MeBoTxtB3 As String, _
                            ByVal MeBoFu As Integer, _
                            ByVal MeBoGrNR As Integer, _
                            ByVal MeBoPvNr As Integer, _
                            ByVal MeBoSymb As Integer)
        ' Label1's designer height, captured on the first call and restored on each later one, so
        ' the growth below does not add up across calls.
        Static fz As Integer
        Try


            Me.Text = MeBoTitel
            ' The wrapped copy only counts lines of 32 characters; the label still shows the
            ' unwrapped message.
            Dim wrappedText As String = [Global].WordWrapped_String(MeBoMeld, 32, vbLf, True)
            Dim wrapCount As Integer = Split(wrappedText, vbLf).Length
            If fz = 0 Then fz = Me.Label1.Height
            Me.Label1.Height = fz

            Me.Label1.Text = MeBoMeld

            Me.Button1.Text = MeBoTxtB1
            Me.Button2.Text = MeBoTxtB2
            Me.Button3.Text = MeBoTxtB3
            Me.Show()
            If MeBoFu >= 10 Then
                MeESC = True
                MeBoFu = MeBoFu - 10
            Else
                MeESC = False
            End If

            Me.Button1.Visible = False
            Me.Button2.Visible = False
            Me.Button3.Visible = False

            Me.Width = 270
            Me.Height = 110
            Me.Panel1.Width = Me.Width
            Me.ClientSize = New Size(270, 100)
            Me.Panel1.Width = Me.ClientSize.Width
            If wrapCount > 0 Then
                ' Each wrapped line adds 12 pixels, so a three-line message makes the label 36
                ' pixels taller than fz. The button panel and the client area follow it down.
                Me.Label1.Height = Me.Label1.Height + (wrapCount * 12)
                Me.Panel1.Top = Me.Label1.Top + Me.Label1.Height + 4
                Me.ClientSize = New Size(270, Me.Label1.Height + Me.Panel1.Height + 10)
            End If


            ' The panel is 270 wide here. Two buttons become 125 wide at left 2 and 140; three
            ' become 80 wide at left 2, 92 and 185. Case 0 shows no button, and any other count
            ' shows only Button1 at its designer size.
            Select Case MeBoFu
                Case 0

                Case 1
                    Me.Button1.Visible = True
                    Me.Button1.Width = Panel1.Width - 10
                    Me.Button1.Left = 5
                Case 2
                    Me.Button1.Visible = True
                    Me.Button2.Visible = True
                    Me.Button1.Width = CInt(Panel1.Width / 2) - 10
                    Me.Button2.Width = CInt(Panel1.Width / 2) - 10
                    Me.Button1.Left = 2
                    Me.Button2.Left = CInt(Panel1.Width / 2) + 5
                Case 3
                    Me.Button1.Visible = True
                    Me.Button2.Visible = True
                    Me.Button3.Visible = True
                    Me.Button1.Width = CInt(Panel1.Width / 3) - 10
                    Me.Button2.Width = CInt(Panel1.Width / 3) - 10
                    Me.Button3.Width = CInt(Panel1.Width / 3) - 10
                    Me.Button1.Left = 2
                    Me.Button2.Left = CInt(Panel1.Width / 3) + 2
                    Me.Button3.Left = CInt(Panel1.Width / 3 * 2) + 5
                Case Else
                    Me.Button1.Visible = True
            End Select
            Me.PictureBox1.Visible = True
            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim iconStream As Stream
            ' A missing resource makes the Bitmap constructor throw; the empty Catch keeps the
            ' previous symbol and lets the rest of the setup continue.
            Try
                ' Remembered so the previous bitmap and its stream are released only when a new
                ' symbol was actually loaded; a MeBoSymb outside 1 to 4 leaves both in place.
                Dim oldBmp As Bitmap = bmpMSGBOXICON
                Select Case MeBoSymb
                    Case 1
                        ' Get the stream of the Embedded icon file.
                        iconStream = myAssembly.GetManifestResourceStream("CALROZO.SYSTEM_close_20.PNG")
                        ' Initialize the Icon object using the IconStream.
                        bmpMSGBOXICON = New Bitmap(iconStream)
                        PictureBox1.Image = bmpMSGBOXICON
                    Case 2
                        ' Get the stream of the Embedded icon file.
                        iconStream = myAssembly.GetManifestResourceStream("CALROZO.SYSTEM_Frage_20.PNG")
                        ' Initialize the Icon object using the IconStream.
                        bmpMSGBOXICON = New Bitmap(iconStream)
                        PictureBox1.Image = bmpMSGBOXICON
                    Case 3
                        iconStream = myAssembly.GetManifestResourceStream("CALROZO.SYSTEM_danger_1_0_20_20.PNG")
                        ' Initialize the Icon object using the IconStream.
                        bmpMSGBOXICON = New Bitmap(iconStream)
                        PictureBox1.Image = bmpMSGBOXICON
                    Case 4
                        iconStream = myAssembly.GetManifestResourceStream("CALROZO.SYSTEM_info_20.PNG")
                        ' Initialize the Icon object using the IconStream.
                        bmpMSGBOXICON = New Bitmap(iconStream)
                        PictureBox1.Image = bmpMSGBOXICON
                End Select
                ' The old bitmap is disposed only after PictureBox1 already shows the new one, and
                ' the old stream only after its bitmap.
                If Not bmpMSGBOXICON Is oldBmp Then
                    If oldBmp IsNot Nothing Then oldBmp.Dispose()
                    If streamMSGBOXICON IsNot Nothing Then streamMSGBOXICON.Dispose()
                    streamMSGBOXICON = iconStream
                End If
            Catch

            End Try

            ' CShort throws for values outside the Short range, and the outer Catch then skips
            ' positioning, focus and KeyPreview.
            MeBoGr = CShort(MeBoGrNR)
            MeBoPV = CShort(MeBoPvNr)

            Dim tmpX As Integer = glb_DesktopX + (glb_DesktopW - Me.Width) / 2
            Dim tmpY As Integer = glb_DesktopY + (glb_DesktopH - Me.Height) / 2
            ' Centres the box within fr.Left, fr.Top, fr.Width and fr.Height using the size just
            ' set above, so the layout steps must run first.
            Me.Location = New Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))
            Me.Button1.Focus()
            ' KeyPreview lets the form's KeyPress see Esc while a button has focus; without it
            ' frmMeldeBox_KeyPress would not fire.
            If MeESC Then
                Me.KeyPreview = True
            Else
                Me.KeyPreview = False
            End If
            Me.Visible = True

        Catch ex As Exception
            Dim strError As String = ""
            strError = ex.ToString()
            If strError = "" Then
            End If

        End Try


    End Sub
    Public Sub MeldeFensterClose()
        ' Drops the topmost state that GotFocus and Timer1 keep setting, then hides the form so
        ' the instance can be shown again.
        Call SetActiveWindowPos(GetHwnd(Me), HWND_NOTOPMOST, Me.Left, Me.Top, 0, 0, 67)
        Me.Hide()
    End Sub
 

    Private Sub frmMeldeBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ShowCursor(0) lowers the cursor display count, which hides the pointer while this flag
        ' is set.
        If MouseUnsichtbar = True Then
            Call ShowCursor(0)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both indexes must be non-negative before answer 1 is stored in Wert of the VDF entry
        ' named in MeldeFenster.
        If MeBoGr > -1 And MeBoPV > -1 Then
            VDF(MeBoGr, MeBoPV).Wert = 1
        End If
        Me.Hide()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Same as Button1, with answer 2.
        If MeBoGr > -1 And MeBoPV > -1 Then
            VDF(MeBoGr, MeBoPV).Wert = 2
        End If
        Me.Hide()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Same as Button1, with answer 3.
        If MeBoGr > -1 And MeBoPV > -1 Then
            VDF(MeBoGr, MeBoPV).Wert = 3
        End If
        Me.Hide()
    End Sub

    Private Sub frmMeldeBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Chr(27) is Esc. It answers 10 only when MeldeFenster enabled it; otherwise the key is
        ' ignored and the box stays open.
        If e.KeyChar = Chr(27) Then
            If MeESC Then
                If MeBoGr > -1 And MeBoPV > -1 Then
                    VDF(MeBoGr, MeBoPV).Wert = 10
                End If
                Me.Hide()
            End If

        End If
    End Sub

    Private Sub frmMeldeBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Try
            Call SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try

            ' Reasserts topmost on each tick only while the box is shown, so other windows cannot
            ' cover it.
            If Me.Visible Then
                Me.BringToFront()
                Call SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button1.KeyUp
        ' Key code 13 is Enter, so releasing it on a button acts as a click. The click handlers
        ' ignore sender and e, so Nothing is passed.
        If e.KeyCode = 13 Then
            Call Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button2.KeyUp
        If e.KeyCode = 13 Then
            Call Button2_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button3.KeyUp
        If e.KeyCode = 13 Then
            Call Button3_Click(Nothing, Nothing)
        End If
    End Sub
End Class
