''' <summary>
''' Draws an on-screen keyboard into three off-screen bitmaps and shows one of them as the form
''' background, while the TextAnzeige text box collects the password and cmbUsername holds the user
''' name. Load copies the constructor's password into the text box, builds the bitmaps through
''' TastenErstellen and shows the main one; OnPaint then copies whichever bitmap is the background
''' onto the form. A mouse press chooses one of three key tables from its height on the form and
''' paints a highlight into that table's bitmap; the release makes that bitmap the background and
''' repaints. Printable characters typed on the keyboard are appended straight to the text box, and
''' closing hands state back to Form1 and clears the shared Sichtbar flag.
''' </summary>
Public Class frmAlphaCode
    ''' <summary>
    ''' Shared, so all instances read one value: Control_GotFocus sets it True and OnClosed sets it
    ''' False.
    ''' </summary>
    Public Shared Sichtbar As Boolean = False
    ''' <summary>
    ''' Created together with the form; OnClosed disables it so that no tick runs after the form has
    ''' closed.
    ''' </summary>
    Private WithEvents VonAussenSchliessenUeberwachung As New Timer
    Private WithEvents TimerToFront As Timer
    ''' <summary>
    ''' Read only in TastenErstellen, where False selects the first of the two label strings for key
    ''' table 1.
    ''' </summary>
    Private m_bIsTopLevel As Boolean
    ''' <summary>
    ''' False from the constructor until frmAlphaCode_Load has built the bitmaps and set the
    ''' background.
    ''' </summary>
    Private FertischGeladen As Boolean

    ''' <summary>
    ''' Both arguments are only stored here; frmAlphaCode_Load later writes m_Passwort into
    ''' TextAnzeige, and the user name is not copied into cmbUsername.
    ''' </summary>
    Public Sub New(ByVal Username As String, ByVal Passwort As String)
        MyBase.New()
        Dim FORCEPASSWORT As Boolean = True 'ab v 7.0
        ' The local is set True on the line above, so Form1.ForcePasswortEingabe is always called,
        ' and it runs before InitializeComponent has created any control of this form.
        If FORCEPASSWORT = True Then Form1.ForcePasswortEingabe()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Passwort = Passwort
        m_Username = Username
        FertischGeladen = False
    End Sub

#Region " Eigenschaften "
    Private m_Passwort As String
    Private m_Username As String
    Private m_Text As String
    ''' <summary>
    ''' Pads the password in TastenErstellen from a four-character run of underscores, so m_MaxLänge
    ''' minus the password length must lie between 0 and 4, or Substring throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private m_MaxLänge As Integer
    Private cShift As String

    Private Table1 As String
    Private Table2 As String
    Private Table3 As String
    Private cShiftFontsize As Single

    ''' <summary>
    ''' Column index whose key rectangle TastenErstellen leaves unfilled; it is set to 6 there.
    ''' </summary>
    Private spacebarStart As Integer
    Private spacebarEnd As Integer
    Private okIndex As Integer
    Private okIndex2 As Integer
    ''' <summary>
    ''' TastenErstellen sets this to False, so the landscape branch with 12 columns and 8 rows is
    ''' the one that runs.
    ''' </summary>
    Private HochKant As Boolean
    Private buttonsPerRow As Integer
    Private buttonsPerColumn As Integer
    Private ToggleIndex As Integer
    Private myFactor As Single
    ''' <summary>
    ''' Row height in pixels, stored rounded by TastenErstellen; the mouse handlers divide by it and
    ''' turn a 0 into 1 so the division cannot fail.
    ''' </summary>
    Private TasteHeight As Integer

    Private m_activeControl As Control

    Private _pressedButtonText As String
    ''' <summary>
    ''' Index 0 to 2 into the array {_bmpKeyboard, _bmpKeyboardSpecial, _bmpKeyboardLowerCase};
    ''' ProcessDownEvent chooses it and frmAlpha_MouseUp uses it to pick the bitmap that is shown.
    ''' </summary>
    Private _iKeyTable As Integer

    Private _clickedButtonRect As Rectangle ' aktuell gedrückter Button

    ''' <summary>
    ''' All three bitmaps have the form's size; every array built from them keeps this order, so a
    ''' table index means the same bitmap everywhere.
    ''' </summary>
    Private _bmpKeyboard As Bitmap
    Private _bmpKeyboardLowerCase As Bitmap
    Private _bmpKeyboardSpecial As Bitmap
    ''' <summary>
    ''' Returns the live text box content rather than m_Passwort, so it includes whatever was typed
    ''' or appended, including any underscore padding.
    ''' </summary>
    Public ReadOnly Property Passwort() As String
        Get
            Return Me.TextAnzeige.Text
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes the combo box text directly, with no copy kept in m_Username.
    ''' </summary>
    Public Property Username() As String
        Get
            Return Me.cmbUsername.Text
        End Get
        Set(ByVal Value As String)
            Me.cmbUsername.Text = Value
        End Set
    End Property

    Private m_originalSize As Size

    Private m_gestureEndPoint As Point
    Private m_referencePoint As Point

    Private m_sizing As Boolean
    Private m_sizeChanged As Boolean
    Private m_initZoomDist As Integer
    Private m_zoomedTasteHeight As Integer
    Private m_xDiff, m_yDiff As Integer
    Private m_lastZoomRefresh As Date
    Private m_zoomTimespan As TimeSpan

    Private _bmpZoom As Bitmap
    Private Shared zoomFactor As Single = 1

#End Region

#Region "Funktions / Sub     --> TastenErstellen"

    ''' <summary>
    ''' Builds all three key-table bitmaps from the form size and Form1's font and scale settings.
    ''' Example with Height 316 and Form1.Myfactor 1: TasteHeight = 316 / 7.9 = 40, key width = 563
    ''' / 12 ≈ 46.9, and myFactor = Max(1, 40 * 7.9 / 50) = 6.32.
    ''' </summary>
    Private Sub TastenErstellen()
        Dim g As Graphics
        Dim i, X, Y, iTextbreite, iVersatz, step1 As Integer
        Dim w, h As Single
        Dim TasteWidth, TasteHeight, fs As Single
        Dim keyBackColor As Color
        Dim mynormalfont As Font
        Dim fontname As String
        Dim cs, myCaption As String

        fontname = Form1.VB6PrintFont

        fs = Form1.VB6FontSize
        ' Because this is set False, the HochKant branches below never run.
        Me.HochKant = False 'ab v 2.9.7 wird immer Quer gefahren nicht vergleichbar zu alten Versionen
        ' Key table 0 reads this string in groups of four characters; its 13 characters give whole
        ' groups only for columns 0, 1 and 2.
        Table1 = "1234567" & ChrW(&HFF9C) & "890-="
        Table2 = ChrW(&H2191) & "QWERTYUIOP" & ChrW(&H2B05) & "[]" & ChrW(&H2B06)
        Table3 = "*" & ChrW(&HFF51) & "ASDFGHJKL;'" & ChrW(&HFF42)
        cs = ChrW(&H21E7)
        If Me.TopMost = True Then myCaption = "OS"

        m_Text = "Willkommen in ALPHA !" & vbCrLf _
                & "" & vbCrLf _
                & "----!     Hier wird der Passwort-Editor geöffnet "

        ' The width is fixed before anything is derived from it, so key widths and bitmap sizes
        ' always start from 563.
        Me.Width = 563
        TasteWidth = Me.Width / 14
        If Me.HochKant = True Then
            TasteHeight = Me.Height / 14.9 ' (T1,Capslock,Return 3* üöäEsc)
            Me.buttonsPerRow = 6
            Me.buttonsPerColumn = 15
        Else
            TasteHeight = Me.Height / 7.9
            Me.buttonsPerRow = 12
            Me.buttonsPerColumn = 8
        End If
        ' The local height is scaled before it is rounded into the field and used for myFactor, so
        ' both see the same scaled value.
        TasteHeight = TasteHeight * Form1.Myfactor
        Me.TasteHeight = CInt(TasteHeight)
        Me.myFactor = Math.Max(1, TasteHeight * 7.9 / 50)
        ' Recorded after the width is fixed, so it holds the size that the bitmaps are built for.
        m_originalSize = Me.Size

        Me.spacebarStart = 6
        Me.spacebarEnd = 10

        ' Without a border the client area matches the form size, which keeps the bitmaps, drawn
        ' at 0,0 in OnPaint, aligned with the mouse coordinates.
        Me.FormBorderStyle = FormBorderStyle.None
        _bmpKeyboard = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        _bmpKeyboardSpecial = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        _bmpKeyboardLowerCase = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim tastenBilder() As Bitmap = {_bmpKeyboard, _bmpKeyboardSpecial, _bmpKeyboardLowerCase}
        _bmpZoom = Nothing

        ' Hintergrundfarbe
        g = Graphics.FromImage(_bmpKeyboard)
        ' Only the main bitmap receives the BackColor fill; the other two are drawn onto without a
        ' background fill.
        g.FillRectangle(New SolidBrush(Me.BackColor), 0, 0, Me.Width * Form1.Myfactor, Me.Height * Form1.Myfactor)
        keyBackColor = Color.Empty

        For iKeyTable As Integer = 0 To 2
            ' Disposes the Graphics of the previous target before switching to the next bitmap; on
            ' the first pass this releases the one used for the background fill.
            g.Dispose()
            g = Graphics.FromImage(tastenBilder(iKeyTable))
            If iKeyTable = 0 Then
                ' Table 0 uses the full font size and the other two tables use 70 percent of it.
                mynormalfont = Form1.GetVB6Font(fontname, fs, FontStyle.Regular)
            Else
                mynormalfont = Form1.GetVB6Font(fontname, fs * 0.7, FontStyle.Regular)
            End If
            X = 0
            Select Case iKeyTable
                Case 0
                    TasteWidth = Me.Width / Me.buttonsPerRow
                Case 1
                    TasteWidth = Me.Width / Me.buttonsPerRow
                Case Else 'lowercase
                    TasteWidth = Me.Width / Me.buttonsPerRow
            End Select
            For j As Integer = 0 To Me.buttonsPerColumn - 1
                Select Case iKeyTable
                    Case 0
                        ' Row top for table 0. Example with TasteHeight 40, Myfactor 1 and j = 3:
                        ' 0.05 * 40 + 3 * 40 = 122.
                        Y = Form1.Myfactor * (0.05 * TasteHeight + j * TasteHeight)

                        ' backgroundcolor für oberste reihe können unterschiedlich gesetzt werden
                        If Me.HochKant = True Then
                            If j = 0 Then                 ' Esc-Caps_Shift
                                keyBackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(174, Byte), Integer))
                            ElseIf j = 1 Then             ' T1
                                keyBackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(174, Byte), Integer))
                            ElseIf j < Me.buttonsPerColumn - 4 Then
                                keyBackColor = Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(139, Byte), Integer))
                            Else
                                keyBackColor = Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(138, Byte), Integer))
                            End If
                        Else
                            ' In landscape every row gets the default key colour except rows 0 and
                            ' 7, which are overridden on the next two lines.
                            keyBackColor = Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(139, Byte), Integer))
                            If j = 0 Then keyBackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(186, Byte), Integer))
                            If j = 7 Then keyBackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(174, Byte), Integer))
                        End If
                    Case 1
                        Select Case j
                            Case 0
                                ' Tables 1 and 2 skip one row: j = 0 stays on row 0, j = 1 goes to
                                ' row 2, and any later j goes to row j + 1.
                                Y = Form1.Myfactor * (0.05 * TasteHeight + j * TasteHeight)
                            Case 1
                                Y = Form1.Myfactor * (0.05 * TasteHeight + 2 * TasteHeight)
                            Case Else
                                Y = Form1.Myfactor * (0.05 * TasteHeight + (j + 1) * TasteHeight)
                        End Select
                        keyBackColor = Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(139, Byte), Integer))
                    Case Else
                        Select Case j
                            Case 0
                                Y = Form1.Myfactor * (0.05 * TasteHeight + j * TasteHeight)
                            Case 1
                                Y = Form1.Myfactor * (0.05 * TasteHeight + 2 * TasteHeight)
                            Case Else
                                Y = Form1.Myfactor * (0.05 * TasteHeight + (j + 1) * TasteHeight)
                        End Select
                        keyBackColor = Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(139, Byte), Integer))
                End Select

                For i = 0 To Me.buttonsPerRow - 1
                    iVersatz = 0

                    ' keyBackColor is set in every branch above, so every key is filled except
                    ' column spacebarStart. Each rectangle starts 10 percent into its cell and
                    ' covers 85 percent of it; iVersatz is still 0 at this point. Example with key
                    ' width 46.9 and i = 2: x ≈ 4.7 + 93.8 = 98.5 and width ≈ 39.9.
                    If keyBackColor <> Color.Empty And i <> Me.spacebarStart Then g.FillRectangle(New SolidBrush(keyBackColor), Form1.Myfactor * (0.1 * TasteWidth + i * TasteWidth), Y + Form1.Myfactor * (0.1 * TasteHeight), Form1.Myfactor * (0.85 * TasteWidth * (1 + iVersatz)), Form1.Myfactor * (0.85 * TasteHeight)) ' rect for each key

                    Select Case Me.HochKant
                        Case False
                            Select Case iKeyTable
                                Case 0
                                    ' With 8 rows, rows 0 to 3 get labels from Table1 and rows 4
                                    ' to 7 draw only the icons at columns 2 and 11.
                                    If j < (Me.buttonsPerColumn) / 2 Then
                                        step1 = 4
                                        ' Guards Substring: with 13 characters, i = 2 needs 12 and
                                        ' passes, while i = 3 needs 16 and is skipped.
                                        If i * step1 + step1 <= Table1.Length Then
                                            w = g.MeasureString(Table1.Substring(i * step1, 2), mynormalfont).Width
                                            ' Each key shows its four-character group small and
                                            ' gray, then the fourth character of that group large
                                            ' and black on the next line.
                                            g.DrawString(Table1.Substring(i * step1, step1), Form1.GetVB6Font(fontname, fs * 0.7, FontStyle.Regular), Brushes.Gray, Form1.Myfactor * (0.1 * TasteWidth + i * TasteWidth + (TasteWidth / 5)), Y + Form1.Myfactor * (0.1 * TasteHeight + 8))
                                            g.DrawString(Table1.Substring(i * step1 + 3, 1), mynormalfont, Brushes.Black, Form1.Myfactor * (0.1 * TasteWidth + i * TasteWidth), Y + Form1.Myfactor * (0.1 * TasteHeight + 1))
                                        End If

                                    ElseIf j >= Me.buttonsPerColumn / 2 Then
                                        If i > 7 Then iVersatz = -1
                                        Select Case i
                                            Case 2
                                                g.DrawImage(Form1.mywnd.BMP_WindowsKey, Form1.myFactor * (0.5 + 0.1 * TasteWidth + i * TasteWidth), Y + Form1.myFactor * (0.5 + 0.1 * TasteHeight + 23))
                                            Case 11
                                                g.FillEllipse(New SolidBrush(Color.DarkSlateGray), Form1.myFactor * (0.1 * TasteWidth + i * TasteWidth - 6 + 2), Y + Form1.myFactor * (0.1 * TasteHeight + 13), Form1.myFactor * 18.0!, Form1.myFactor * 18.0!) 'middle
                                                g.DrawString(ChrW(&HFF51), Form1.GetVB6Font(fontname, 13, FontStyle.Bold), New SolidBrush(Color.LightGray), Form1.myFactor * (0.1 * TasteWidth + i * TasteWidth), Y + Form1.myFactor * (0.1 * TasteHeight + 17))

                                        End Select
                                    End If
                                Case 1
                                    step1 = 4
                                    ' This reassigns the Table1 field itself. Table 0 is
                                    ' unaffected because its whole loop finishes before table 1
                                    ' starts; both replacement strings have 15 characters, so
                                    ' Substring(i, 1) holds for columns 0 to 11.
                                    If Me.m_bIsTopLevel = False Then
                                        Table1 = "*+.,-" & ChrW(&HF050) & "n7" & ChrW(&H2600) & "x" & ChrW(&HA9) & "dDCF"  '3 tasten on (-> bei on mehr tasten)
                                    Else
                                        Table1 = "*+.,-" & ChrW(&HF050) & "nD" & ChrW(&H2600) & "xWX" & ChrW(&HA9) & "FC"    '3 tasten off

                                    End If
                                    w = g.MeasureString(Table1.Substring(i, 1), mynormalfont).Width
                                    g.DrawString(Table1.Substring(i, 1), mynormalfont, Brushes.Black, Form1.Myfactor * (0.1 * TasteWidth + i * TasteWidth), Y + Form1.Myfactor * (0.1 * TasteHeight + 3))
                                Case Else
                                    step1 = 4
                            End Select

                        Case True
                            Select Case iKeyTable
                                Case Else

                            End Select
                    End Select

                Next
            Next j
        Next iKeyTable
        g.Dispose()
        ' Only when the remembered active control is the text box: with m_MaxLänge 4 and password
        ' "ab" the box shows "ab__" and the caret is placed at 2.
        If Me.m_activeControl Is Me.TextAnzeige Then
            cs = "____"
            TextAnzeige.Text = m_Passwort & cs.Substring(0, m_MaxLänge - m_Passwort.Length)
            TextAnzeige.SelectionStart = m_Passwort.Length
            If Not (Me.ActiveControl Is Nothing) Then
                If Me.m_activeControl Is Me.TextAnzeige Then cs = "("
            End If
        End If
        ' The caption receives cs, which is the arrow character set near the top of this method,
        ' "____", or "(" depending on the branch above.
        Me.Text = cs
        ' Drawn with CreateGraphics, so the black rectangle is not part of any bitmap and
        ' disappears the next time that area is repainted.
        Using gForm As Graphics = CreateGraphics()
            gForm.FillRectangle(Brushes.Black, 0, 0, 120, 50)
        End Using
    End Sub
#End Region


    ' ORDER of Events
    ' form.load -> form.activated -> form.lostfocus -> form.getfocus-> form.deactivated


    Private Sub cmbUsername_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

#Region "  Form.Closed / Closing"

    ''' <summary>
    ''' Starts taste as a process. When ".msc" appears after its first character, the new process's
    ''' main window is maximized. Any exception, including a Nothing result from Process.Start, is
    ''' swallowed, so a failed start does nothing.
    ''' </summary>
    Public Sub exTasteGedrückt(ByVal taste As String)
        Dim pr As Process
        Try
            pr = Process.Start(taste)
            If taste.IndexOf(".msc") > 0 Then
                Systemcommands.ShowWindow(pr.MainWindowHandle, Systemcommands.ShowWindowCommands.SW_SHOWMAXIMIZED)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' >>>>>>>>>>>>>>>>>>>>>>>>>>    Form Closed - at X close
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        ' The order matters: the flag is cleared and the text captured before Form1 is notified,
        ' so Form1.frmAlpha_Closed can read the final values. MyBase.OnClosed is not called, so
        ' Closed event handlers are not raised.
        Sichtbar = False
        ' Copies the typed text into m_Passwort as the form closes.
        m_Passwort = Me.TextAnzeige.Text
        CALROZO.Form1.V2.SIMV2enableintroverlapping = True
        Form1.VB6tastaturbutton = False
        Form1.frmAlpha_Closed()
        VonAussenSchliessenUeberwachung.Enabled = False
    End Sub

#End Region
#Region " Form.LOAD "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, which runs frmAlphaCode_Load and builds the bitmaps before
        ' the form is brought to the front and focused.
        MyBase.OnLoad(e)
        If Me.CanFocus Then
            Me.BringToFront()
            Me.Focus()
        End If
    End Sub

    Private Sub Control_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Sets the shared visibility flag whenever the handled control receives focus.
        Sichtbar = True
    End Sub

#End Region

    ' >>>>>>>>>>>>>>>>>>>>>>>>>>    Form Activated
    Private Sub frmAlphaCode_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub
    ' >>>>>>>>>>>>>>>>>>>>>>>>>>    Form KeyPress
    Private Sub frmAlpha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Control characters such as Backspace and Enter are ignored. AppendText always adds at
        ' the end of the box, whatever the caret position.
        If Not Char.IsControl(e.KeyChar) Then Me.TextAnzeige.AppendText(e.KeyChar)

    End Sub
    ' >>>>>>>>>>>>>>>>>>>>>>>>>>    Form KeyUP
    Private Sub frmAlpha_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        ' The typed character is taken in KeyPress, which carries its case.

    End Sub


#Region " TastatureS PAINT + Timer + Touch-GEsTurEN "


    Private Sub frmAlphaCode_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    ''' <summary>
    ''' Chooses the key table from the press height: below 4 rows it is table 0, below 6 rows table
    ''' 1, otherwise table 2. Example with TasteHeight 40: Y = 150 gives table 0, Y = 200 gives
    ''' table 1 and Y = 300 gives table 2. A highlight is then painted into that table's bitmap.
    ''' </summary>
    Public Overridable Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim X As Integer
        Dim Y As Integer
        Dim w, w2 As Integer
        Dim gr As Graphics
        Dim TasteWidth As Single = Me.Width / Me.buttonsPerRow
        Dim tastenBilder() As Bitmap = {_bmpKeyboard, _bmpKeyboardSpecial, _bmpKeyboardLowerCase}
        ' Reset on every press, so frmAlpha_MouseUp shows the bitmap unless something sets this
        ' flag before the release.
        m_sizeChanged = False


        If TasteWidth = 0 Then TasteWidth = 1
        ' This writes the field itself, so a zero height stays corrected for later handlers.
        If TasteHeight = 0 Then TasteHeight = 1

        'on touch - down - event

        ' press down on key
        If e.X < 14 * TasteWidth + 1 Then

            If e.Y < 4 * TasteHeight + 1 Then
                _iKeyTable = 0
            ElseIf e.Y < 6 * TasteHeight + 1 Then
                _iKeyTable = 1
            Else
                _iKeyTable = 2
            End If

            ' Tasten nur für gedrückt markieren
            w = Math.Min(11, Math.Floor(e.X / TasteWidth)) 'button 00-11
            Y = CInt(Math.Floor(e.Y / TasteHeight))
            Y = YzuKeyTable(Y, _iKeyTable)

            'values:
            'X=(.1+i) * TasteWidth
            'Y=(.1+ Y) * TasteHeight
            'w(idth)=.85* tastewidth
            'h(eigth)=.85* tasteheight
            Select Case _iKeyTable
                Case 0
                    ' Ersetzung der oberen Zwischenraeume
                    ' ----------------------------------------

                    gr = Graphics.FromImage(tastenBilder(_iKeyTable))
                    ' In table 0 only row 0, columns 0, 1 and 11, is repainted, using the colour
                    ' from GetColor.
                    If (Y = 0 And (w = 0 Or w = 1 Or w = 11)) Then
                        Using keyBrush As New SolidBrush(GetColor(1, Y, w))
                            gr.FillRectangle(keyBrush, (0.1 + w) * TasteWidth, (0.1 + Y) * TasteHeight, 0.85 * TasteWidth, 0.85 * TasteHeight)
                        End Using
                    End If
                Case 1
                    gr = Graphics.FromImage(tastenBilder(_iKeyTable))
                    DrawButtonRelease(gr, w, Y, Cursor.Current.HotSpot.X, Cursor.Current.HotSpot.Y, Color.FromArgb(255, 192, 255, 192)) 'beim Runterdrücken auf gedrückt anpassen
                Case Else
                    gr = Graphics.FromImage(tastenBilder(_iKeyTable))
                    DrawButtonRelease(gr, w, Y, Cursor.Current.HotSpot.X, Cursor.Current.HotSpot.Y, Color.FromArgb(255, 192, 255, 192)) 'beim Runterdrücken auf gedrückt anpassen

                    ' Rechteck markieren
                    Using markBrush As New SolidBrush(Color.FromArgb(255, 192, 255, 192))
                        ' The highlight uses the same 10 percent offset and 85 percent size as the
                        ' key rectangles in TastenErstellen, so it covers exactly one key.
                        gr.FillRectangle(markBrush, (0.1 + w) * TasteWidth, (0.1 + Y) * TasteHeight, 0.85 * TasteWidth, 0.85 * TasteHeight)
                    End Using

            End Select
            ' The highlight is drawn into the bitmap itself, so it stays there and becomes visible
            ' once MouseUp makes that bitmap the background.
            gr.Dispose()

        End If


    End Sub
    Public Overridable Sub ProcessMoveEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim X, Y As Integer
        Dim TasteWidth As Single = Me.Width / Me.buttonsPerRow
        'on touch - move - event

        ' during drag
        If e.X < Me.Width And Me.TasteHeight > 0 Then
            ' Only the end point is stored, and only while the pointer is within the form width
            ' and a row height has been set.
            m_gestureEndPoint = New Point(e.X, e.Y)
            X = CInt(Math.Floor(e.X / TasteWidth))
            Y = CInt(Math.Floor(e.Y / Me.TasteHeight))
        End If


    End Sub
    ''' <summary>
    ''' Converts the release height to a row and maps it through YzuKeyTable, using the table chosen
    ''' at the press rather than one derived from the release point.
    ''' </summary>
    Public Overridable Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim X As Integer
        Dim Y As Integer
        Dim TasteWidth As Single = Me.Width / Me.buttonsPerRow
        'on touch - up event

        If TasteWidth = 0 Then TasteWidth = 1
        ' This also corrects the field, like the same check in ProcessDownEvent.
        If Me.TasteHeight = 0 Then TasteHeight = 1

        If e.X < 14 * TasteWidth + 1 Then

            X = e.X : Y = e.Y
            Y = CInt(Math.Floor(Y / Me.TasteHeight))
            Y = YzuKeyTable(Y, _iKeyTable)
            Exit Sub

        End If

    End Sub
#End Region
#Region " TASTEN "

    Private Sub frmAlpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ProcessDownEvent(e)
    End Sub

    ''' <summary>
    ''' Runs ProcessUpEvent first, then shows the bitmap of the table chosen at the press. Before
    ''' any press, _iKeyTable is 0, so the main bitmap is shown.
    ''' </summary>
    Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ProcessUpEvent(e)
        If m_sizeChanged = False Then
            Dim tastenBilder() As Bitmap = {_bmpKeyboard, _bmpKeyboardSpecial, _bmpKeyboardLowerCase}
            Dim bmp As Bitmap = tastenBilder(_iKeyTable)

            Me.BackgroundImage = bmp
            Me.Invalidate()
        End If
    End Sub

    Private Sub toggleCase()
        Dim figure, cs As String

    End Sub


    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String
        Dim labelIndex As Integer
        Select Case Me.HochKant
            Case False
                If buttonIndex < 16 Then

                ElseIf buttonIndex < 32 Then

                Else
                    labelIndex = buttonIndex
                End If
            Case True
        End Select
    End Function

#End Region


#Region " OnPaintBackground  OnPaint "
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim bmp As Bitmap

        ' The base call paints BackColor and BackgroundImage; OnPaint then draws the chosen bitmap
        ' over them at full size.
        MyBase.OnPaintBackground(e)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim bmp As Bitmap

        ' Falls back to the main bitmap when the background is not a Bitmap, so a bitmap must
        ' exist before the first paint.
        bmp = TryCast(Me.BackgroundImage, Bitmap)
        If bmp Is Nothing Then bmp = _bmpKeyboard

        ' This draws the bitmap of the active table, or the main bitmap when none is set. It must exist before the
        ' first paint, which frmAlphaCode_Load ensures.
        e.Graphics.DrawImage(bmp, 0, 0)
        ' Called after the bitmap is drawn, so Paint event handlers draw on top of the keyboard.
        MyBase.OnPaint(e)
    End Sub

#End Region


    Private Sub TimerToFront_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerToFront.Tick
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Dim myHandle As IntPtr
        Dim myHandleActiveWindow As IntPtr

        Select Case m.Msg
            Case &H200
                'only works with WndProc
            Case &H201
                ' WM_LBUTTONDOWN reaches ProcessDownEvent through the MouseDown event raised by the
                ' base handler below.
            Case &H202
                ' WM_LBUTTONUP reaches ProcessUpEvent through the MouseUp event.
            Case &H203
            Case &H204
            Case &H205
            Case &HB91
        End Select
        ' Every message passes through to the base handler unchanged; without this call the form
        ' would raise no MouseDown or MouseUp and the keys would not react.
        MyBase.WndProc(m)
    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        Dim hWnd As IntPtr
        If Form1.VB6tastaturbutton = False Then
            ' Returns early on a disposed form while Form1.VB6tastaturbutton is False.
            If Me.IsDisposed Then Exit Sub
        End If
    End Sub

    Private Sub frmAlphaCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set before TastenErstellen, so the underscore padding written there replaces the plain
        ' password rather than being overwritten by it.
        Me.TextAnzeige.Text = m_Passwort
        TastenErstellen()
        ' Set only after TastenErstellen has created the bitmaps; the Invalidate that follows
        ' makes OnPaint draw the main keyboard.
        Me.BackgroundImage = _bmpKeyboard

        Me.Invalidate()
        FertischGeladen = True

    End Sub

End Class
