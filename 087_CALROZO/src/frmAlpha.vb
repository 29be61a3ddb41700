' Shows a modal on-screen alphanumeric keyboard that edits the text in TextAnzeige and returns it
' through Zeichenfolge. OnPaint draws the whole key grid itself, asks GetButtonLabelFromIndex for
' the label of each row-major grid index under the current orientation and key table, and caches
' one keyboard bitmap per table. A left-button release hands the held key's label to
' exTasteGedrückt, which edits the text, cycles the three key tables through toggleCase, or ends
' the dialog with OK or Cancel; frmAlpha_KeyUp maps Escape and Enter onto that same path. Keys are
' ignored until Timer2 sets FertischGeladen, Timer1 keeps the form topmost, and a 100 ms timer
' closes the form when the global glbEingabeDialogeSchliessen is set. The global
' RemoteBildSteuerungAus is saved and forced True when the form loads, and the closing handler
' restores it.
#Region "Imports"

Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.Math
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports CALROZO.ModAPIWrapper
Imports CALROZO.ModRegion

#End Region

Partial Public Class frmAlpha
    Dim m_bIsTopLevel As Boolean
    ''' <summary>
    ''' Stays False until Timer2 ticks; while it is False, exTasteGedrückt ignores every key,
    ''' including OK and ESC coming from the hardware keyboard.
    ''' </summary>
    Dim FertischGeladen As Boolean

    ''' <summary>
    ''' Value of the global RemoteBildSteuerungAus captured in frmAlpha_Load; the closing handler
    ''' writes it back to the global, so the dialog's override to True ends with the dialog.
    ''' </summary>
    Dim m_RemoteBildSteuerungAus As Boolean
    Dim cShift As String = "^¨°"
    ''' <summary>
    ''' Labels of the toggle key for key tables 0, 1 and 2. GetButtonLabelFromIndex shows the one
    ''' for the current table, and exTasteGedrückt and OnPaint treat a press of any of the three as
    ''' a table switch rather than as text.
    ''' </summary>
    Dim Table1 As String
    Dim Table2 As String
    Dim Table3 As String
    ''' <summary>
    ''' Point size of the toggle key's label font, before scaling by myFactor.
    ''' </summary>
    Dim cShiftFontsize As Single

    ''' <summary>
    ''' With this constructor m_MaxLänge stays 0, which exTasteGedrückt treats as no length limit.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the initial text and the maximum length; a MaxLänge of 0 or less means exTasteGedrückt
    ''' applies no limit.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal MaxLänge As Integer)
        MyBase.New()
        InitializeComponent()
        m_Text = Text
        m_MaxLänge = MaxLänge
    End Sub

    ''' <summary>
    ''' Same as the two-argument constructor, and also stores the Passwort flag in m_Passwort.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal MaxLänge As Integer, ByVal Passwort As Boolean)
        MyBase.New()
        InitializeComponent()
        m_Text = Text
        m_MaxLänge = MaxLänge
        m_Passwort = Passwort
    End Sub

    Dim Inputpanel1 As Microsoft.WindowsCE.Forms.InputPanel
    ''' <summary>
    ''' Disables the input panel each time the text box gets focus, so the system soft keyboard
    ''' stays off while this form's own keys are used. exTasteGedrückt refocuses the box after each
    ''' key, so this handler runs again then.
    ''' </summary>
    Private Sub TextAnzeige_GotFocus(sender As Object, e As EventArgs) Handles TextAnzeige.GotFocus
        Inputpanel1.Enabled = False
    End Sub

    Private m_Text As String
    Private m_Passwort As Boolean
    Private m_MaxLänge As Integer
    ''' <summary>
    ''' Grid indices where the spacebar starts and ends; OnPaint draws one border spanning both and
    ''' leaves the cells in between unpainted.
    ''' </summary>
    Private spacebarStart As Integer
    Private spacebarEnd As Integer
    ''' <summary>
    ''' okIndex is the upper cell of the two-row OK key, where OnPaint draws the tall border and the
    ''' label; okIndex2 is the lower cell, which OnPaint skips.
    ''' </summary>
    Private okIndex As Integer
    Private okIndex2 As Integer
    ''' <summary>
    ''' Grid index of the key-table switch key, whose label is drawn in its own font size.
    ''' </summary>
    Private ToggleIndex As Integer
    ''' <summary>
    ''' True selects the portrait label table in GetButtonLabelFromIndex and leaves the toggle-key
    ''' colour out of the cached keyboard bitmap.
    ''' </summary>
    Private HochKant As Boolean
    ''' <summary>
    ''' Grid size in keys. The key at column x and row y has index buttonsPerRow * y + x, so the
    ''' label tables only line up with matching counts.
    ''' </summary>
    Private buttonsPerRow As Integer
    Private buttonsPerColumn As Integer
    ''' <summary>
    ''' Scale applied to the font sizes and to the pressed-key offsets in OnPaint.
    ''' </summary>
    Private myFactor As Single
    ''' <summary>
    ''' Side length in pixels of one key cell; every key position and bitmap size in OnPaint is a
    ''' multiple of it.
    ''' </summary>
    Private TasteHeight As Integer

    ''' <summary>
    ''' Label of the key being held. frmAlpha_MouseUp consumes and clears it, and OnPaint uses it to
    ''' colour and label the pressed-key overlay.
    ''' </summary>
    Private _pressedButtonText As String
    ''' <summary>
    ''' Current key table, cycled 0, 1, 2 by toggleCase; it picks both the label set and the cached
    ''' keyboard bitmap.
    ''' </summary>
    Dim _iKeyTable As Integer

    Private m_originalSize As System.Drawing.Size
    Private m_gestureEndPoint As System.Drawing.Point
    Private m_referencePoint As System.Drawing.Point
    Private m_sizing As Boolean
    Private m_sizeChanged As Boolean
    Private m_initZoomDist As Integer
    Private m_zoomedTasteHeight As Integer
    Private m_xDiff As Integer
    Private m_yDiff As Integer
    Private m_lastZoomRefresh As DateTime
    Private m_zoomTimespan As TimeSpan
    ''' <summary>
    ''' Screen area of the held key. OnPaint draws the pressed overlay there while it is not empty,
    ''' and frmAlpha_MouseUp invalidates and empties it on release.
    ''' </summary>
    Private _clickedButtonRect As Rectangle
    ''' <summary>
    ''' Cached keyboard images, one per key table. OnPaint builds each the first time its table is
    ''' shown and reuses it on later paints.
    ''' </summary>
    Private _bmpKeyboard As Bitmap
    Private _bmpKeyboardLowerCase As Bitmap
    Private _bmpKeyboardSpecial As Bitmap
    Private _bmpZoom As Bitmap
    Private Shared zoomFactor As Single = 1.0F

    ''' <summary>
    ''' Applies one key label to the text. It reads the current text and caret from TextAnzeige,
    ''' edits m_Text, then writes the text back with the caret one place further on. OK and ESC
    ''' close the dialog instead, and the table labels switch the key set.
    ''' </summary>
    Public Sub exTasteGedrückt(ByVal taste As String)
        ' Keys arriving before Timer2 has ticked are dropped entirely.
        If Not FertischGeladen Then Exit Sub

        ' The text box is taken as the current state, so edits made directly in it are kept.
        m_Text = TextAnzeige.Text
        Dim SelectionStart As Integer
        SelectionStart = TextAnzeige.SelectionStart
        Dim myStringPart As String
            Dim myStringPart2 As String
            Select Case taste
                Case "BS"
                    ' With empty text there is nothing to delete, and returning here also leaves
                    ' the caret where it is.
                    If m_Text.Length = 0 Then Exit Sub
                    ' With a selection, backspace removes exactly the selected characters; the Try
                    ' swallows an out-of-range substring and leaves the text unchanged.
                    If TextAnzeige.SelectionLength > 0 Then
                        'Markierten Text rausschneiden
                        Try
                            myStringPart = m_Text.Substring(SelectionStart, TextAnzeige.SelectionLength)
                            m_Text = m_Text.Remove(SelectionStart, myStringPart.Length)
                            myStringPart = Nothing
                        Catch
                        End Try
                    Else
                        'aktuelles Zeichen rausnehmen
                        If SelectionStart > 0 Then
                            ' Removes the character before the caret. Subtracting 2 here and
                            ' adding 1 at the end nets one step back: for "abc" with the caret at
                            ' 3, the result is "ab" with the caret at 2.
                            m_Text = m_Text.Remove(SelectionStart - 1, 1)  'BackSpace
                            SelectionStart -= 2 'Wo soll der Cursor hin?
                        Else
                            ' At position 0 nothing is removed, and -1 plus the final +1 keeps the
                            ' caret at 0.
                            SelectionStart -= 1
                        End If
                    End If
                Case "OK"
                    ' Stops the topmost timer before the result is set. Setting DialogResult on a
                    ' modal form closes it, and exiting here skips the write-back; m_Text already
                    ' holds the box text read above.
                    Timer1.Enabled = False
                    'Applikation beenden
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Exit Sub
                Case "ESC"
                    Timer1.Enabled = False
                    ' Cancel ends the dialog the same way, and m_Text still holds the box text
                    ' read above, so Zeichenfolge reports that text even after a cancel.
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Exit Sub
                ' Any of the three toggle labels switches key tables. The write-back below still
                ' runs and moves the caret one place to the right.
                Case Table1, Table2, Table3
                    toggleCase()
                Case "CLR"
                    ' Clears the whole text; the write-back then sets the caret on an empty text.
                    m_Text = ""
                Case Else
                    ' Input stops once the length equals a positive m_MaxLänge. For example, with
                    ' m_MaxLänge 10 and ten characters typed, further character keys do nothing,
                    ' even when text is selected.
                    If (m_Text.Length = m_MaxLänge) And (m_MaxLänge > 0) Then Exit Sub

                    ' A selection is replaced: it is cut here, and the key is inserted where the
                    ' selection started.
                    If TextAnzeige.SelectionLength > 0 Then
                        'Markierten Text rausschneiden
                        Try
                            ' Same selection cut as for backspace; the Catch keeps the text
                            ' unchanged when the range does not fit.
                            myStringPart2 = m_Text.Substring(SelectionStart, TextAnzeige.SelectionLength)
                            m_Text = m_Text.Remove(SelectionStart, myStringPart2.Length)
                            myStringPart2 = Nothing
                        Catch
                        End Try
                    End If

                    ' Key-table labels are single characters, so the +1 applied to the caret below
                    ' lands just after the inserted character.
                    m_Text = m_Text.Insert(SelectionStart, taste)
            End Select

            'Aktuelle Angaben übertragen...
            TextAnzeige.Text = m_Text  'Anzeigetexte sind relevant...
            ' Writing the text resets the box, so the selection is cleared and the caret is set
            ' explicitly afterwards.
            TextAnzeige.SelectionLength = 0
            TextAnzeige.SelectionStart = SelectionStart + 1 'nach vorn
            ' Returns focus to the box so the caret stays visible; this also triggers
            ' TextAnzeige_GotFocus.
            TextAnzeige.Focus()


    End Sub
    ''' <summary>
    ''' The dialog's text: set from the constructor argument, updated on every key by
    ''' exTasteGedrückt, and read by the caller after the dialog ends.
    ''' </summary>
    Public Property Zeichenfolge() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
    End Sub

    ''' <summary>
    ''' TastenErstellen runs before the base call because MyBase.OnLoad raises the Load event, so
    ''' frmAlpha_Load runs after the keys have been set up. The form is then placed at the pointer
    ''' within its screen, the topmost timer is started and close polling begins.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        TastenErstellen()
        MyBase.OnLoad(e)
        Timer1.Enabled = False
        ' ShowCursor(0) lowers the Win32 cursor display count, hiding the pointer when
        ' MouseUnsichtbar is set.
        If MouseUnsichtbar Then ShowCursor(0)


        Dim myPoint As PointApi
        ' The form opens where the pointer is; that point is then clamped into the rectangle
        ' GetScreenRect returns for it.
        Dim pointerResult As Integer = GetCursorPos(myPoint)

        Dim myP As New System.Drawing.Point
        myP.X = myPoint.x
        myP.Y = myPoint.y
        Dim myRect As Rectangle = GetScreenRect(myP.X, myP.Y)
        'Nun den Bildschirm anpassen...
        Dim iWidth, iHeight As Integer
        ' Pulls a point that lies left of or above the rectangle back onto its edge.
        If myP.Y < myRect.Top Then myP.Y = myRect.Top
        If myP.X < myRect.Left Then myP.X = myRect.Left
        ' Adds 12 and 14 pixels to the form size as a margin, then moves the form up or left so
        ' the enlarged box fits. With a rectangle of 800 by 480 at 0,0, a 400 by 300 form and the
        ' pointer at 600,300, X becomes 800 - 412 = 388 and Y becomes 480 - 314 = 166.
        iWidth = Width + 12
        iHeight = Height + 14
        If myP.Y + iHeight > myRect.Top + myRect.Height Then
            myP.Y = myRect.Top + myRect.Height - iHeight
        End If
        If myP.X + iWidth > myRect.Left + myRect.Width Then
            myP.X = myRect.Left + myRect.Width - iWidth
        End If
        Left = myP.X
        Top = myP.Y
        Me.Location = New Point(myP.X, myP.Y)
        ' Re-asserts topmost placement once per second through Timer1_Tick.
        Timer1.Interval = 1000
        Timer1.Enabled = True

        [Global].SetIcon(Me)

        Me.Left = Me.Left
        Me.Top = Me.Top

        ' The input panel is disabled here as well, before the text box first gets focus.
        Inputpanel1.Enabled = False
        ' Polls the global close flag every 100 ms; frmAlpha_Load starts the same timer earlier.
        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True

    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself, then lets exTasteGedrückt accept keys.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        FertischGeladen = True
    End Sub

    ''' <summary>
    ''' On closing, stops both timers so neither fires on a closing form, restores the global
    ''' RemoteBildSteuerungAus saved in frmAlpha_Load, and disposes the child controls. Any
    ''' exception is swallowed so that closing continues.
    ''' </summary>
    Private Sub frmNumerisch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            Try
                Timer1.Enabled = False
                VonAussenSchliessenUeberwachung.Enabled = False
                RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
                Dim mySysCtl As Control
                For Each mySysCtl In Controls
                    mySysCtl.Dispose()
                    mySysCtl = Nothing
                Next

            Catch ex As Exception

            End Try
    End Sub

    ''' <summary>
    ''' Returns without acting on any character; Escape and Enter are acted on in frmAlpha_KeyUp
    ''' instead.
    ''' </summary>
    Private Sub frmAlpha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As String = e.KeyChar.ToString
        Select Case key
            Case Chr(Keys.Escape), Chr(Keys.Enter)
                Exit Sub
            Case Chr(Keys.Back)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Maps the hardware Escape and Enter keys to the on-screen ESC and OK labels, so they close
    ''' the dialog with Cancel or OK through exTasteGedrückt. Like all keys there, they are ignored
    ''' until FertischGeladen is True.
    ''' </summary>
    Private Sub frmAlpha_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then exTasteGedrückt("ESC")
        If e.KeyCode = Keys.Enter Then exTasteGedrückt("OK")
        If e.KeyCode = Keys.Delete Then
        End If
    End Sub

    ''' <summary>
    ''' Releasing the left button completes a key press. The label recorded while pressing is
    ''' applied, the pressed key's area is repainted without the overlay, and the press state is
    ''' cleared whether or not a key was hit.
    ''' </summary>
    Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' An empty label means the press did not land on a labelled key, so only the
                ' highlight is cleared.
                If _pressedButtonText IsNot Nothing AndAlso _pressedButtonText <> String.Empty Then
                    ' a button was pressed, process it
                    exTasteGedrückt(_pressedButtonText)
                    If Not _clickedButtonRect.IsEmpty Then
                        ' Invalidating only the key's rectangle queues a paint that runs after the
                        ' rectangle is emptied below, so OnPaint redraws that area without the
                        ' overlay.
                        Invalidate(_clickedButtonRect)
                    End If
                Else
                    If Not _clickedButtonRect.IsEmpty Then
                        Invalidate(_clickedButtonRect)
                    End If
                End If
                _clickedButtonRect = Rectangle.Empty
                _pressedButtonText = String.Empty
            End If


        Catch ex As Exception
            ' If applying the key throws, the press state is still reset so that the next paint
            ' shows no stuck key.
            _clickedButtonRect = Rectangle.Empty
            _pressedButtonText = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Steps the key table from 0 to 1 to 2 and back to 0. The full repaint makes OnPaint pick, and
    ''' if needed build, the bitmap for the new table.
    ''' </summary>
    Private Sub toggleCase()
        _iKeyTable += 1
        If _iKeyTable > 2 Then _iKeyTable = 0
        Invalidate()
    End Sub
    ''' <summary>
    ''' Returns the label of the key at a grid index for the current orientation and table. BS, OK,
    ''' ESC, CLR and the table labels are commands for exTasteGedrückt; every other non-empty result
    ''' is one character inserted as text. An empty result means a blank key, and an _iKeyTable
    ''' outside 0 to 2 leaves the result Nothing, which callers treat the same way.
    ''' </summary>
    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String
        ' Portrait layout: BS, CLR, ESC and the two OK cells are indices 7, 15, 23, 31 and 39.
        ' They are 8 apart, so with 8 keys per row they form the last column. The spacebar covers
        ' 50 to 54 and the toggle key is 55.
        If HochKant Then
            Select Case buttonIndex
                Case 0
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "1"
                        Case 1
                            GetButtonLabelFromIndex = "!"
                        Case 2
                            ' An empty label draws a blank key and is never sent, because
                            ' frmAlpha_MouseUp ignores empty text.
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 1
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "2"
                        Case 1
                            GetButtonLabelFromIndex = Chr(34)
                        Case 2
                            GetButtonLabelFromIndex = "²"
                    End Select
                Case 2
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "3"
                        Case 1
                            GetButtonLabelFromIndex = "§"
                        Case 2
                            GetButtonLabelFromIndex = "³"
                    End Select
                Case 3
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "4"
                        Case 1
                            GetButtonLabelFromIndex = "$"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 4
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "5"
                        Case 1
                            GetButtonLabelFromIndex = "%"
                        Case 2
                            GetButtonLabelFromIndex = "€"
                    End Select
                ' Some keys, such as 5, 6 and 7 here, keep the same label in all three tables.
                Case 5
                    GetButtonLabelFromIndex = "!"
                Case 6
                    GetButtonLabelFromIndex = "?"
                Case 7
                    GetButtonLabelFromIndex = "BS"
                Case 8
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "6"
                        Case 1
                            GetButtonLabelFromIndex = "&"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 9
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "7"
                        Case 1
                            GetButtonLabelFromIndex = "/"
                        Case 2
                            GetButtonLabelFromIndex = "{"
                    End Select
                Case 10
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "8"
                        Case 1
                            GetButtonLabelFromIndex = "("
                        Case 2
                            GetButtonLabelFromIndex = "["
                    End Select
                Case 11
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "9"
                        Case 1
                            GetButtonLabelFromIndex = ")"
                        Case 2
                            GetButtonLabelFromIndex = "]"
                    End Select
                Case 12
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "0"
                        Case 1
                            GetButtonLabelFromIndex = "="
                        Case 2
                            GetButtonLabelFromIndex = "}"
                    End Select
                Case 13
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "/"
                        Case 1
                            GetButtonLabelFromIndex = "\"
                        Case 2
                            GetButtonLabelFromIndex = "|"
                    End Select
                Case 14
                    GetButtonLabelFromIndex = "="
                Case 15
                    GetButtonLabelFromIndex = "CLR"
                Case 16
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "A"
                        Case 1
                            GetButtonLabelFromIndex = "a"
                        Case 2
                            GetButtonLabelFromIndex = "ä"
                    End Select
                Case 17
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "B"
                        Case 1
                            GetButtonLabelFromIndex = "b"
                        Case 2
                            GetButtonLabelFromIndex = "Ä"
                    End Select
                Case 18
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "C"
                        Case 1
                            GetButtonLabelFromIndex = "c"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 19
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "D"
                        Case 1
                            GetButtonLabelFromIndex = "d"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 20
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "E"
                        Case 1
                            GetButtonLabelFromIndex = "e"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 21
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "F"
                        Case 1
                            GetButtonLabelFromIndex = "f"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 22
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "G"
                        Case 1
                            GetButtonLabelFromIndex = "g"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 23
                    GetButtonLabelFromIndex = "ESC"
                Case 24
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "H"
                        Case 1
                            GetButtonLabelFromIndex = "h"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 25
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "I"
                        Case 1
                            GetButtonLabelFromIndex = "i"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 26
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "J"
                        Case 1
                            GetButtonLabelFromIndex = "j"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 27
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "K"
                        Case 1
                            GetButtonLabelFromIndex = "k"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 28
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "L"
                        Case 1
                            GetButtonLabelFromIndex = "l"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 29
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "M"
                        Case 1
                            GetButtonLabelFromIndex = "m"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 30
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "N"
                        Case 1
                            GetButtonLabelFromIndex = "n"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                ' Both cells of the two-row OK key return OK, so a press on either half confirms.
                Case 31, 39
                    GetButtonLabelFromIndex = "OK"
                Case 32
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "O"
                        Case 1
                            GetButtonLabelFromIndex = "o"
                        Case 2
                            GetButtonLabelFromIndex = "ö"
                    End Select
                Case 33
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "P"
                        Case 1
                            GetButtonLabelFromIndex = "p"
                        Case 2
                            GetButtonLabelFromIndex = "Ö"
                    End Select
                Case 34
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Q"
                        Case 1
                            GetButtonLabelFromIndex = "q"
                        Case 2
                            GetButtonLabelFromIndex = "@"
                    End Select
                Case 35
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "R"
                        Case 1
                            GetButtonLabelFromIndex = "r"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 36
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "S"
                        Case 1
                            GetButtonLabelFromIndex = "s"
                        Case 2
                            GetButtonLabelFromIndex = "ß"
                    End Select
                Case 37
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "T"
                        Case 1
                            GetButtonLabelFromIndex = "t"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 38
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "U"
                        Case 1
                            GetButtonLabelFromIndex = "u"
                        Case 2
                            GetButtonLabelFromIndex = "ü"
                    End Select
                Case 40
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "V"
                        Case 1
                            GetButtonLabelFromIndex = "v"
                        Case 2
                            GetButtonLabelFromIndex = "Ü"
                    End Select
                Case 41
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "W"
                        Case 1
                            GetButtonLabelFromIndex = "w"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 42
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "X"
                        Case 1
                            GetButtonLabelFromIndex = "x"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 43
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Y"
                        Case 1
                            GetButtonLabelFromIndex = "y"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 44
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Z"
                        Case 1
                            GetButtonLabelFromIndex = "z"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select
                Case 45
                    GetButtonLabelFromIndex = "<"
                Case 46
                    GetButtonLabelFromIndex = ">"
                Case 47
                    GetButtonLabelFromIndex = "."
                Case 48
                    GetButtonLabelFromIndex = "-"
                Case 49
                    GetButtonLabelFromIndex = "#"
                ' Every spacebar cell returns a single space, so pressing anywhere on the wide key
                ' inserts one space.
                Case 50, 51, 52, 53, 54
                    GetButtonLabelFromIndex = " " ' "SPACEBAR_LEER"
                ' The toggle key shows the label of the current table; pressing it moves to the
                ' next table.
                Case 55
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = Table1 '"FUNC1"
                        Case 1
                            GetButtonLabelFromIndex = Table2 '"FUNC2"
                        Case 2
                            GetButtonLabelFromIndex = Table3 '"FUNC3"
                        Case Else
                            GetButtonLabelFromIndex = Table1 '"FUNC1"
                    End Select
                ' Indices outside the layout get an empty label.
                Case Else
                    GetButtonLabelFromIndex = String.Empty
            End Select
        Else
            ' Landscape layout: BS, CLR, ESC and the two OK cells are indices 10, 21, 32, 43 and
            ' 54. They are 11 apart, forming the last column with 11 keys per row. The spacebar
            ' covers 49 to 52, and the toggle key 53 sits left of the lower OK cell.
            Select Case buttonIndex
                Case 0
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "1"
                        Case 1
                            GetButtonLabelFromIndex = "!"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 1
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "2"
                        Case 1
                            GetButtonLabelFromIndex = Chr(34)
                        Case 2
                            GetButtonLabelFromIndex = "²"
                    End Select

                Case 2
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "3"
                        Case 1
                            GetButtonLabelFromIndex = "§"
                        Case 2
                            GetButtonLabelFromIndex = "³"
                    End Select

                Case 3
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "4"
                        Case 1
                            GetButtonLabelFromIndex = "$"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 4
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "5"
                        Case 1
                            GetButtonLabelFromIndex = "%"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 5
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "6"
                        Case 1
                            GetButtonLabelFromIndex = "&"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 6
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "7"
                        Case 1
                            GetButtonLabelFromIndex = "/"
                        Case 2
                            GetButtonLabelFromIndex = "{"
                    End Select

                Case 7
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "8"
                        Case 1
                            GetButtonLabelFromIndex = "("
                        Case 2
                            GetButtonLabelFromIndex = "["
                    End Select

                Case 8
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "9"
                        Case 1
                            GetButtonLabelFromIndex = ")"
                        Case 2
                            GetButtonLabelFromIndex = "]"
                    End Select

                Case 9
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "0"
                        Case 1
                            GetButtonLabelFromIndex = "+"
                        Case 2
                            GetButtonLabelFromIndex = "}"
                    End Select

                Case 10
                    GetButtonLabelFromIndex = "BS"

                Case 11
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "A"
                        Case 1
                            GetButtonLabelFromIndex = "a"
                        Case 2
                            GetButtonLabelFromIndex = "ä"
                    End Select

                Case 12
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "B"
                        Case 1
                            GetButtonLabelFromIndex = "b"
                        Case 2
                            GetButtonLabelFromIndex = "Ä"
                    End Select

                Case 13
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "C"
                        Case 1
                            GetButtonLabelFromIndex = "c"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 14
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "D"
                        Case 1
                            GetButtonLabelFromIndex = "d"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 15
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "E"
                        Case 1
                            GetButtonLabelFromIndex = "e"
                        Case 2
                            GetButtonLabelFromIndex = "€"
                    End Select

                Case 16
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "F"
                        Case 1
                            GetButtonLabelFromIndex = "f"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 17
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "G"
                        Case 1
                            GetButtonLabelFromIndex = "g"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 18
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "H"
                        Case 1
                            GetButtonLabelFromIndex = "h"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 19
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "I"
                        Case 1
                            GetButtonLabelFromIndex = "i"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 20
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "J"
                        Case 1
                            GetButtonLabelFromIndex = "j"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 21
                    GetButtonLabelFromIndex = "CLR"

                Case 22
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "K"
                        Case 1
                            GetButtonLabelFromIndex = "k"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 23
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "L"
                        Case 1
                            GetButtonLabelFromIndex = "l"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 24
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "M"
                        Case 1
                            GetButtonLabelFromIndex = "m"
                        Case 2
                            GetButtonLabelFromIndex = "µ"
                    End Select

                Case 25
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "N"
                        Case 1
                            GetButtonLabelFromIndex = "n"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 26
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "O"
                        Case 1
                            GetButtonLabelFromIndex = "o"
                        Case 2
                            GetButtonLabelFromIndex = "ö"
                    End Select

                Case 27
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "P"
                        Case 1
                            GetButtonLabelFromIndex = "p"
                        Case 2
                            GetButtonLabelFromIndex = "Ö"
                    End Select

                Case 28
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Q"
                        Case 1
                            GetButtonLabelFromIndex = "q"
                        Case 2
                            GetButtonLabelFromIndex = "@"
                    End Select

                Case 29
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "R"
                        Case 1
                            GetButtonLabelFromIndex = "r"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 30
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "S"
                        Case 1
                            GetButtonLabelFromIndex = "s"
                        Case 2
                            GetButtonLabelFromIndex = "ß"
                    End Select

                Case 31
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "T"
                        Case 1
                            GetButtonLabelFromIndex = "t"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 32
                    GetButtonLabelFromIndex = "ESC"

                Case 33
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "U"
                        Case 1
                            GetButtonLabelFromIndex = "u"
                        Case 2
                            GetButtonLabelFromIndex = "ü"
                    End Select

                Case 34
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "V"
                        Case 1
                            GetButtonLabelFromIndex = "v"
                        Case 2
                            GetButtonLabelFromIndex = "Ü"
                    End Select

                Case 35
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "W"
                        Case 1
                            GetButtonLabelFromIndex = "w"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 36
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "X"
                        Case 1
                            GetButtonLabelFromIndex = "x"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 37
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Y"
                        Case 1
                            GetButtonLabelFromIndex = "y"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 38
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "Z"
                        Case 1
                            GetButtonLabelFromIndex = "z"
                        Case 2
                            ' In table 2, this key and index 40 insert a space.
                            GetButtonLabelFromIndex = " "
                    End Select

                Case 39
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "."
                        Case 1
                            GetButtonLabelFromIndex = ":"
                        Case 2
                            GetButtonLabelFromIndex = ";"
                    End Select

                Case 40
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "-"
                        Case 1
                            GetButtonLabelFromIndex = "_"
                        Case 2
                            GetButtonLabelFromIndex = " "
                    End Select

                Case 41
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "#"
                        Case 1
                            GetButtonLabelFromIndex = "'"
                        Case 2
                            GetButtonLabelFromIndex = "®"
                    End Select

                Case 42
                    GetButtonLabelFromIndex = "="

                Case 43, 54
                    GetButtonLabelFromIndex = "OK"

                Case 44
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "!"
                        Case 1
                            GetButtonLabelFromIndex = ","
                        Case 2
                            GetButtonLabelFromIndex = ";"
                    End Select

                Case 45
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "?"
                        Case 1
                            GetButtonLabelFromIndex = "*"
                        Case 2
                            GetButtonLabelFromIndex = "~"
                    End Select

                Case 46
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "/"
                        Case 1
                            GetButtonLabelFromIndex = "\"
                        Case 2
                            GetButtonLabelFromIndex = "|"
                    End Select

                Case 47
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = "<"
                        Case 1
                            GetButtonLabelFromIndex = "^"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 48
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = ">"
                        Case 1
                            GetButtonLabelFromIndex = "°"
                        Case 2
                            GetButtonLabelFromIndex = ""
                    End Select

                Case 49, 50, 51, 52
                    GetButtonLabelFromIndex = " " '"SPACEBAR_LEER"

                ' Toggle key for the landscape grid, behaving the same as index 55 in portrait.
                Case 53
                    Select Case _iKeyTable
                        Case 0
                            GetButtonLabelFromIndex = Table1 '"FUNC1"
                        Case 1
                            GetButtonLabelFromIndex = Table2 '"FUNC2"
                        Case 2
                            GetButtonLabelFromIndex = Table3 '"FUNC3"
                        Case Else
                            GetButtonLabelFromIndex = Table1 '"FUNC1"
                    End Select

                Case Else
                    GetButtonLabelFromIndex = String.Empty
            End Select
        End If

    End Function
    ''' <summary>
    ''' Leaves the background unpainted because OnPaint covers the whole client area with one image,
    ''' so the screen is not cleared between paints.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        '' do nothing
    End Sub
    ''' <summary>
    ''' Paints in two layers. The first is a cached image of all keys for the current table, built
    ''' here on first use. The second, while a key is held, is a coloured overlay of that key.
    ''' Everything is composed in an off-screen bitmap the size of the form and copied to the screen
    ''' with one DrawImage.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim imgBack As Bitmap = Nothing
        Dim imgAll As Bitmap = Nothing
        Dim imgKLR As Bitmap = Nothing
        Dim imgOK As Bitmap = Nothing
        Dim imgShift As Bitmap = Nothing
        Dim imgESC As Bitmap = Nothing
        Dim g As Graphics = Nothing
        Dim gPressed As Graphics = Nothing
        Dim fontBig As Font = Nothing
        Dim fontSmall As Font = Nothing
        Dim fontSmallItalic As Font = Nothing
        Dim fontBrush As Brush = Nothing
        Try
            ' Nothing is painted while m_sizing is True, so the last image stays on screen.
            If m_sizing Then Exit Sub
            Dim kbWidth, kbHeight As Integer
            ' Keyboard image size in pixels; with TasteHeight 42 and an 11 by 5 grid it is 462 by
            ' 210.
            kbWidth = buttonsPerRow * TasteHeight
            kbHeight = buttonsPerColumn * TasteHeight
            ' Builds an image only for a table that has none yet. AndAlso binds more tightly than
            ' OrElse, so each line tests one table.
            If (_iKeyTable = 0) AndAlso (_bmpKeyboard Is Nothing) OrElse
               ((_iKeyTable = 1) AndAlso (_bmpKeyboardLowerCase Is Nothing)) OrElse
               ((_iKeyTable = 2) AndAlso (_bmpKeyboardSpecial Is Nothing)) Then
                m_sizeChanged = False
                ' One key-high strip in the ordinary key colour, tiled down every row below to
                ' give all keys their background.
                imgAll = New Bitmap(kbWidth, TasteHeight, Imaging.PixelFormat.Format32bppRgb) 'Rahmen Hier 84x48
                g = Graphics.FromImage(imgAll)
                DrawEffect(g,
                           Effekt_EingabeDialog, 0, 0, imgAll.Width, imgAll.Height,
                           Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                g.Dispose()
                g = Nothing

                ' Single tiles in the CLR, OK, toggle and ESC colours; the OK tile is two keys
                ' tall so it covers both OK cells.
                imgKLR = New Bitmap(TasteHeight, TasteHeight, Imaging.PixelFormat.Format32bppRgb) 'CLR Taste 42x42
                g = Graphics.FromImage(imgKLR)
                DrawEffect(g,
                           Effekt_EingabeDialog, 0, 0, imgKLR.Width, imgKLR.Height,
                           Effekt_Farbe_CLR, Effekt_Farbe_CLR)
                g.Dispose()
                g = Nothing

                imgOK = New Bitmap(TasteHeight, TasteHeight * 2, Imaging.PixelFormat.Format32bppRgb) ' OK Taste 42x90
                g = Graphics.FromImage(imgOK)
                DrawEffect(g,
                           Effekt_EingabeDialog, 0, 0, imgOK.Width, imgOK.Height,
                           Effekt_Farbe_OK, Effekt_Farbe_OK)
                g.Dispose()
                g = Nothing

                imgShift = New Bitmap(TasteHeight, TasteHeight, Imaging.PixelFormat.Format32bppRgb) ' Shift-Taste 42x42
                g = Graphics.FromImage(imgShift)
                DrawEffect(g,
                           Effekt_EingabeDialog, 0, 0, imgShift.Width, imgShift.Height,
                           Effekt_Farbe_Umschalt, Effekt_Farbe_Umschalt)
                g.Dispose()
                g = Nothing

                imgESC = New Bitmap(TasteHeight, TasteHeight, Imaging.PixelFormat.Format32bppRgb) ' ESC-Taste 42x42
                g = Graphics.FromImage(imgESC)
                DrawEffect(g,
                           Effekt_EingabeDialog, 0, 0, imgESC.Width, imgESC.Height,
                           Effekt_Farbe_ESC, Effekt_Farbe_ESC)
                g.Dispose()
                g = Nothing

                ' The cached bitmap for the current table becomes the drawing target; it is kept
                ' in a field and outlives this paint.
                Select Case _iKeyTable
                    Case 0
                        _bmpKeyboard = New Bitmap(kbWidth, kbHeight, _
                                                       Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboard)
                    Case 1
                        _bmpKeyboardLowerCase = New Bitmap(kbWidth, kbHeight, _
                                                       Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboardLowerCase)
                    Case 2
                        _bmpKeyboardSpecial = New Bitmap(kbWidth, kbHeight, _
                                                        Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboardSpecial)
                End Select

                For i As Integer = 0 To buttonsPerColumn - 1          'Hintergrund mit imgAll auffüllen - Höhe
                    g.DrawImage(imgAll, 0, (i * TasteHeight))
                Next i

                ' Special tiles go in the last column: CLR on row 1, ESC on row 2 and OK on rows 3
                ' and 4. In landscape the toggle tile sits one column to the left on row 4;
                ' portrait draws no toggle tile, so that key keeps the ordinary colour.
                g.DrawImage(imgKLR, (buttonsPerRow - 1) * TasteHeight, TasteHeight) 'Spalte, Zeile
                g.DrawImage(imgOK, (buttonsPerRow - 1) * TasteHeight, 3 * TasteHeight) 'OK Taste
                If HochKant = True Then
                Else
                    g.DrawImage(imgShift, (buttonsPerRow - 2) * TasteHeight, 4 * TasteHeight) 'Shift-/Toggle-Taste
                End If
                g.DrawImage(imgESC, (buttonsPerRow - 1) * TasteHeight, 2 * TasteHeight) 'ESC Taste
                'Schriftarten und Farbpinsel für den Text in den Buttons erzeugen und zeichnen...
                fontBig = New Font(FontFamily.GenericSansSerif, 12 * myFactor, FontStyle.Regular)
                fontSmall = New Font(FontFamily.GenericSansSerif, 8 * myFactor, FontStyle.Regular)
                fontSmallItalic = New Font(FontFamily.GenericSansSerif, cShiftFontsize * myFactor, FontStyle.Regular)
                fontBrush = New SolidBrush(SystemColors.ControlText)

                Dim x, y, currentButtonIndex As Integer
                Dim label As String
                Dim textSize As SizeF
                ' Walks the grid column by column. currentButtonIndex is the row-major index that
                ' GetButtonLabelFromIndex expects; for example, column 3, row 2 with 11 keys per
                ' row gives 25.
                For x = 0 To buttonsPerRow - 1
                    For y = 0 To buttonsPerColumn - 1
                        currentButtonIndex = buttonsPerRow * y + x
                        Select Case currentButtonIndex
                            ' Case order matters here. The spanning keys are matched before the
                            ' generic single-key case, and the later cells of a spanning key match
                            ' the empty case, so nothing is drawn over the wide border.
                            Case spacebarStart
                                ' draw a spacebar with a width of (SpacebarEnd - SpacebarStart + 1) buttons
                                Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight * (spacebarEnd - spacebarStart + 1), TasteHeight, 1)
                                ' leave the rest of the spacebar buttons undrawn but reserved
                            Case okIndex
                                ' draw an OK button with a height of 2 button
                                Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight * 2, 1)
                                ' The OK label is centred on the line between its two rows, which
                                ' is the middle of the tall key. With TasteHeight 42, row 3 and a
                                ' text height of 14, its top is 126 + 42 - 7 = 161.
                                label = GetButtonLabelFromIndex(currentButtonIndex)
                                If label IsNot Nothing AndAlso label <> String.Empty Then
                                    textSize = g.MeasureString(label, fontSmall)
                                    g.DrawString(label, fontSmall, fontBrush, _
                                      CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2), _
                                      CInt(y * TasteHeight + TasteHeight - textSize.Height / 2))
                                    textSize = Nothing
                                End If
                                label = Nothing
                                ' leave the rest of the OK button undrawn but reserved
                            Case okIndex2, spacebarStart + 1 To spacebarEnd
                                ' leave the rest of the OK button undrawn but reserved
                            Case ToggleIndex
                                Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight * 2, 1)
                                ' The toggle label sits left of centre, using thirds instead of
                                ' halves. With TasteHeight 42 and a text width of 18 it starts 14
                                ' - 6 = 8 pixels into the key, and it is centred vertically within
                                ' one key height.
                                label = GetButtonLabelFromIndex(currentButtonIndex)
                                If label IsNot Nothing AndAlso label <> String.Empty Then
                                    textSize = g.MeasureString(label, fontSmallItalic)
                                    g.DrawString(label, fontSmallItalic, fontBrush,
                                        CInt(x * TasteHeight + TasteHeight / 3 - textSize.Width / 3),
                                        CInt(y * TasteHeight + (TasteHeight - textSize.Height) / 2))
                                    textSize = Nothing
                                End If
                                label = Nothing
                            Case Else
                                Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight, 1)
                                label = GetButtonLabelFromIndex(currentButtonIndex)
                                'Draw string with the button label
                                If label IsNot Nothing AndAlso label <> String.Empty Then
                                    ' Word labels such as OK or CLR use the small font and single
                                    ' characters the big one; each is centred in its key.
                                    If label.Length > 1 Then
                                        textSize = g.MeasureString(label, fontSmall)
                                        g.DrawString(label, fontSmall, fontBrush,
                                                     CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2),
                                                     CInt(y * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                    Else
                                        textSize = g.MeasureString(label, fontBig)
                                        g.DrawString(label, fontBig, fontBrush,
                                                     CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2),
                                                     CInt(y * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                    End If
                                    textSize = Nothing
                                End If
                                label = Nothing
                            End Select
                    Next y
                Next x
                ' The temporary tiles are disposed and set to Nothing here, so the Finally block
                ' does not dispose them a second time.
                g.Dispose()
                g = Nothing
                imgAll.Dispose()
                imgKLR.Dispose()
                imgOK.Dispose()
                imgShift.Dispose()
                imgESC.Dispose()
                imgAll = Nothing
                imgKLR = Nothing
                imgOK = Nothing
                imgShift = Nothing
                imgESC = Nothing
            End If

            ' Off-screen composition buffer the size of the whole form, cleared to black; the
            ' black stays visible around the keyboard.
            imgBack = New Bitmap(Width, Height, _
                                          Imaging.PixelFormat.Format32bppRgb) 'Screen
            g = Graphics.FromImage(imgBack)
            g.Clear(Color.Black)

            Select Case _iKeyTable
                Case 0
                    ' The keyboard is drawn one key height below the top of the form.
                    g.DrawImage(_bmpKeyboard, 0, TasteHeight)
                Case 1
                    g.DrawImage(_bmpKeyboardLowerCase, 0, TasteHeight)
                Case 2
                    g.DrawImage(_bmpKeyboardSpecial, 0, TasteHeight)
            End Select

            ' The held key is repainted over the keyboard image in its own colour, with its label
            ' shifted down and to the right.
            If Not _clickedButtonRect.IsEmpty Then


                ' a button is clicked, draw it on the clicked position!
                Dim imagesLeftSpace As Integer = CInt(5 * myFactor)
                ' CInt rounds halves to even, so with myFactor 1 the label offset is CInt(2.5) = 2
                ' pixels and the extra effect height is 5.
                Dim textPixelsOverImage As Integer = CInt(2.5 * myFactor)
                Dim bmpTastendruck As New Bitmap(_clickedButtonRect.Width, _
                                                _clickedButtonRect.Height, _
                                              Imaging.PixelFormat.Format32bppRgb)
                gPressed = Graphics.FromImage(bmpTastendruck) 'damit auch die gedrückte Taste einen Rand hat...
                ' The overlay colour follows the key's kind, matching the colours of the cached
                ' tiles.
                Select Case _pressedButtonText
                    Case "CLR"
                        DrawEffect(gPressed,
                                   Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + imagesLeftSpace,
                                   Effekt_Farbe_CLR, Effekt_Farbe_CLR)
                    Case "OK"
                        DrawEffect(gPressed,
                           Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + imagesLeftSpace,
                           Effekt_Farbe_OK, Effekt_Farbe_OK)
                    Case "ESC"
                        DrawEffect(gPressed,
                           Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + imagesLeftSpace,
                           Effekt_Farbe_ESC, Effekt_Farbe_ESC)
                    Case Table1, Table2, Table3
                        DrawEffect(gPressed,
                           Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + imagesLeftSpace,
                           Effekt_Farbe_Umschalt, Effekt_Farbe_Umschalt)
                    Case Else
                        DrawEffect(gPressed,
                           Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + imagesLeftSpace,
                           Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                End Select

                Dim pressedButtonLabelSize As SizeF
                If _pressedButtonText IsNot Nothing AndAlso _pressedButtonText <> String.Empty Then
                    ' When the cached image was not rebuilt during this paint, the brush and fonts
                    ' are still Nothing, so each is created here on demand.
                    If fontBrush Is Nothing Then
                        fontBrush = New SolidBrush(SystemColors.ControlText)
                    End If
                    ' Multi-character labels other than the listed commands and the table labels
                    ' get a coloured overlay but no text.
                    If _pressedButtonText.Length > 1 Then
                        Select Case _pressedButtonText
                            Case "ESC", "OK", "CLR", "BS"
                                If fontSmall Is Nothing Then fontSmall = New Font(FontFamily.GenericSansSerif, 8 * myFactor, FontStyle.Regular)
                                pressedButtonLabelSize = gPressed.MeasureString(_pressedButtonText, fontSmall)
                                ' Command labels use the small font, centred on the key and then
                                ' moved by the pressed offset.
                                gPressed.DrawString(_pressedButtonText, fontSmall, fontBrush, _
                                  _clickedButtonRect.Width / 2 - pressedButtonLabelSize.Width / 2 + textPixelsOverImage, _
                                              _clickedButtonRect.Height / 2 - pressedButtonLabelSize.Height / 2 + textPixelsOverImage)
                            Case Table1, Table2, Table3
                                If fontSmallItalic Is Nothing Then fontSmallItalic = New Font(FontFamily.GenericSansSerif, cShiftFontsize * myFactor, FontStyle.Italic)
                                pressedButtonLabelSize = g.MeasureString(_pressedButtonText, fontSmallItalic)
                                gPressed.DrawString(_pressedButtonText, fontSmallItalic, fontBrush, _
                                  _clickedButtonRect.Width / 2 - pressedButtonLabelSize.Width / 2 + textPixelsOverImage, _
                                              _clickedButtonRect.Height / 2 - pressedButtonLabelSize.Height / 2 + textPixelsOverImage)
                        End Select
                    Else
                        If fontBig Is Nothing Then fontBig = New Font(FontFamily.GenericSansSerif, 12 * myFactor, FontStyle.Regular)
                        If fontSmallItalic Is Nothing Then fontSmallItalic = New Font(FontFamily.GenericSansSerif, cShiftFontsize * myFactor, FontStyle.Italic)
                        Select Case _pressedButtonText
                            Case Table1, Table2, Table3
                                pressedButtonLabelSize = gPressed.MeasureString(_pressedButtonText, fontSmallItalic)
                                gPressed.DrawString(_pressedButtonText, fontSmallItalic, fontBrush, _
                                  _clickedButtonRect.Width / 2 - pressedButtonLabelSize.Width / 2 + textPixelsOverImage, _
                                  _clickedButtonRect.Height / 2 - pressedButtonLabelSize.Height / 2 + textPixelsOverImage)
                            Case Else
                                pressedButtonLabelSize = gPressed.MeasureString(_pressedButtonText, fontBig)
                                gPressed.DrawString(_pressedButtonText, fontBig, fontBrush, _
                                  _clickedButtonRect.Width / 2 - pressedButtonLabelSize.Width / 2 + textPixelsOverImage, _
                                  _clickedButtonRect.Height / 2 - pressedButtonLabelSize.Height / 2 + textPixelsOverImage)
                        End Select
                    End If
                    pressedButtonLabelSize = Nothing
                End If
                ' The overlay is copied to the key's position; its bitmap is exactly the key's
                ' size, so anything drawn beyond it is cut off.
                g.DrawImage(bmpTastendruck, _clickedButtonRect.X, _clickedButtonRect.Y)
                gPressed.Dispose()
                bmpTastendruck.Dispose()
                gPressed = Nothing
                bmpTastendruck = Nothing
                Draw3DBorder(g, _clickedButtonRect.X, _clickedButtonRect.Y, _clickedButtonRect.Width, _clickedButtonRect.Height, 0)
            End If
            ' A single copy of the finished buffer to the screen.
            e.Graphics.DrawImage(imgBack, 0, 0)
        Catch
        Finally
            ' Runs after success or after a swallowed exception, so every GDI object created in
            ' this paint is disposed. The cached keyboard bitmaps are fields and are left alone.
            If Not imgBack Is Nothing Then imgBack.Dispose() : imgBack = Nothing
            If Not imgAll Is Nothing Then imgAll.Dispose() : imgAll = Nothing
            If Not imgKLR Is Nothing Then imgKLR.Dispose() : imgKLR = Nothing
            If Not imgOK Is Nothing Then imgOK.Dispose() : imgOK = Nothing
            If Not imgShift Is Nothing Then imgShift.Dispose() : imgShift = Nothing
            If Not imgESC Is Nothing Then imgESC.Dispose() : imgESC = Nothing
            If Not g Is Nothing Then g.Dispose() : g = Nothing
            If Not gPressed Is Nothing Then gPressed.Dispose() : gPressed = Nothing
            If Not fontBig Is Nothing Then fontBig.Dispose() : fontBig = Nothing
            If Not fontSmall Is Nothing Then fontSmall.Dispose() : fontSmall = Nothing
            If Not fontSmallItalic Is Nothing Then fontSmallItalic.Dispose() : fontSmallItalic = Nothing
            If Not fontBrush Is Nothing Then fontBrush.Dispose() : fontBrush = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each tick (every 1000 ms, as set in OnLoad) brings the form to the front and marks it
    ''' topmost. The NOMOVE and NOSIZE flags make the call ignore the zero position and size
    ''' arguments.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.BringToFront()

        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, 0, 0, 0, 0, SWP_SHOWWINDOW Or SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    ''' <summary>
    ''' Saves the global RemoteBildSteuerungAus and forces it True while the dialog is open; the
    ''' closing handler restores the saved value.
    ''' </summary>
    Private Sub frmAlpha_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_RemoteBildSteuerungAus = RemoteBildSteuerungAus
        RemoteBildSteuerungAus = True
        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True

    End Sub

    ''' <summary>
    ''' Lets other code close this dialog. Once the global glbEingabeDialogeSchliessen is True, the
    ''' next 100 ms tick stops both timers and closes the form with Cancel.
    ''' </summary>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            Timer1.Enabled = False
            VonAussenSchliessenUeberwachung.Enabled = False
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

    End Sub

End Class
