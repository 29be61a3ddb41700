' Shows an on-screen keyboard for choosing a user name and typing a password. The keys are painted
' on the form below a name combo box and a masked password box. Load sets the key size and toggle
' labels, then calls TastenErstellen to size the form and build both fields. OnLoad raises Load
' first, then centres the window and sets FertischGeladen; until that flag is set, no key counts.
' A mouse press finds the cell label via GetButtonLabelFromIndex, and the release passes it to
' exTasteGedrückt, which edits the field that last had focus or sets DialogResult. OnPaint caches
' one keyboard bitmap per key table.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ScriptingInterfaces

''' <summary>
''' The form is a stack of square cells TasteHeight wide. Row 0 holds the name combo box and row 1
''' the password box. The painted key grid starts at y = 2 * TasteHeight, and a key's index is its
''' grid row times buttonsPerRow plus its column, counted from that grid origin. OnPaint,
''' frmAlpha_MouseDown and GetButtonLabelFromIndex all rely on this numbering.
''' </summary>
Public Class frmAlphaCode


    ''' <summary>
    ''' Shared across all instances: OnLoad sets it True and OnClosed sets it back to False, so
    ''' other code can ask whether the dialog is currently showing without holding a reference to
    ''' it.
    ''' </summary>
    Public Shared Sichtbar As Boolean = False

    ''' <summary>
    ''' Only stores the two values; the fields are built later by TastenErstellen during Load. The
    ''' password is copied into m_Text there and shown preselected in the password box. The name is
    ''' used to preselect the matching combo entry.
    ''' </summary>
    Public Sub New(ByVal Username As String, ByVal Passwort As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Passwort = Passwort
        m_Username = Username
        ' Key input stays blocked until OnLoad has positioned the window; exTasteGedrückt returns
        ' at once while this is False.
        FertischGeladen = False
    End Sub
    Dim m_bIsTopLevel As Boolean
    ''' <summary>
    ''' Set True only at the end of OnLoad. It is the gate that exTasteGedrückt checks, so events
    ''' that arrive while the form is still being built are dropped.
    ''' </summary>
    Dim FertischGeladen As Boolean
    Dim m_Passwort As String
    Dim m_Username As String
    ''' <summary>
    ''' Working copy of the text being edited. exTasteGedrückt reloads it from the focused field on
    ''' every key and writes it back afterwards, so it never has to stay in sync between keys.
    ''' </summary>
    Dim m_Text As String
    ''' <summary>
    ''' Upper limit for typed characters. exTasteGedrückt applies it only when it is above 0, so 0
    ''' means no limit there; it is also copied to the password box's MaxLength.
    ''' </summary>
    Dim m_MaxLänge As Integer
    Dim cShift As String
    ''' <summary>
    ''' Table1 to Table3 hold the label of the toggle key for key tables 0, 1 and 2. The same
    ''' strings act as the command that exTasteGedrückt and OnPaint recognise, so a normal key must
    ''' never return one of these texts.
    ''' </summary>
    Dim Table1 As String
    Dim Table2 As String
    Dim Table3 As String
    ''' <summary>
    ''' Point size of the toggle key's label before scaling; OnPaint multiplies it by myFactor for
    ''' the Wingdings font.
    ''' </summary>
    Dim cShiftFontsize As Single
    ''' <summary>
    ''' First and last grid index of the wide space bar. OnPaint draws one border spanning
    ''' spacebarEnd - spacebarStart + 1 cells from spacebarStart and skips the cells after it.
    ''' </summary>
    Dim spacebarStart As Integer
    Dim spacebarEnd As Integer
    ''' <summary>
    ''' Grid indexes of the two cells of the double-height OK key: okIndex is the upper cell where
    ''' the border and label are drawn, okIndex2 the cell below it that OnPaint skips.
    ''' </summary>
    Dim okIndex As Integer
    Dim okIndex2 As Integer
    ''' <summary>
    ''' True when the primary screen is taller than wide. It selects the 8-by-7 portrait key grid
    ''' instead of the 11-by-5 landscape one, both in layout and in GetButtonLabelFromIndex.
    ''' </summary>
    Dim HochKant As Boolean
    ''' <summary>
    ''' Grid size in cells. The form's client area is buttonsPerRow cells wide and buttonsPerColumn
    ''' + 2 cells high, the two extra rows being the name and password fields.
    ''' </summary>
    Dim buttonsPerRow As Integer
    Dim buttonsPerColumn As Integer
    ''' <summary>
    ''' Grid index of the key that cycles the key tables; its label is Table1, Table2 or Table3
    ''' depending on the current table.
    ''' </summary>
    Dim ToggleIndex As Integer
    ''' <summary>
    ''' Final scaling factor chosen by TastenErstellen (at least 1 whenever it differs from 1);
    ''' OnPaint scales fonts and the pressed-key offsets with it.
    ''' </summary>
    Dim myFactor As Single
    ''' <summary>
    ''' Edge length of one key cell in pixels. Load sets 30, and TastenErstellen multiplies it once
    ''' by the factor, so TastenErstellen must run exactly once after that assignment.
    ''' </summary>
    Dim TasteHeight As Integer
    Private Shared zoomFactor As Single = 1.0F

    ''' <summary>
    ''' Last of the two input fields that received focus, set by Control_GotFocus; exTasteGedrückt
    ''' edits this control and ignores keys while it is still Nothing.
    ''' </summary>
    Dim m_activeControl As Windows.Forms.Control

    ''' <summary>
    ''' Returns what is currently in the password box, not the value passed to the constructor;
    ''' before the box exists it returns an empty string.
    ''' </summary>
    Public ReadOnly Property Passwort() As String
        Get
            If Not TextAnzeige Is Nothing Then
                Return TextAnzeige.Text
            Else
                Return String.Empty
            End If

        End Get
    End Property

    ''' <summary>
    ''' The getter reads the combo box text, so it reflects whatever the user picked or typed there.
    ''' </summary>
    Public Property Username() As String
        Get
            If Not cmbUsername Is Nothing Then
                Return cmbUsername.Text
            Else
                Return String.Empty
            End If

        End Get
        Set(ByVal Value As String)
            ' The assigned value is not used: any assignment shows the fixed caption "New
            ' Password" in the combo box and disables it, so the user can no longer change the
            ' name.
            If Not cmbUsername Is Nothing Then
                cmbUsername.Text = "New Password"
                cmbUsername.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Computes the scale factor and grid layout from the primary screen, sets the client size, and
    ''' creates the name combo box and password box at rows 0 and 1. It then fills the combo box
    ''' with user names and puts focus on the password box. It needs TasteHeight already set and
    ''' changes TasteHeight itself, so it must run only once per form.
    ''' </summary>
    Private Sub TastenErstellen()

        Dim ButtonCountX As Integer = 320
        Dim ButtonCountY As Integer = 240
        Dim Zoom As Integer = 62
        ' Starting factor from the global setting; the check below may reduce it to fit the
        ' screen.
        Dim Faktor As Single = glbNumerischFaktor

        Dim Desktop_Width As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim Desktop_Height As Integer = Screen.PrimaryScreen.Bounds.Height

        ' Portrait versus landscape is decided from the full primary screen bounds, not from the
        ' desktop area used for centring in OnLoad.
        HochKant = Desktop_Height > Desktop_Width

        ' The form is laid out on a base of 320 by 240 times the factor. If that does not fit
        ' the screen, the factor becomes the smaller of width / 320 and height / 240. For
        ' example, glbNumerischFaktor 3 on an 800 by 600 screen needs 960, which does not fit,
        ' so the factor becomes 2.5. A 240-wide screen would give 0.75, which is raised to 1
        ' below.
        If Desktop_Width < CInt(ButtonCountX * Faktor) Or Desktop_Height < CInt(ButtonCountY * Faktor) Then
            'Kleinerer Zoom
            Faktor = Math.Min(Desktop_Width / ButtonCountX, Desktop_Height / ButtonCountY)
        Else
            'Größerer Zoom

        End If

        ' Screens taller than 240 pixels get a fixed border; smaller ones get no border, so the
        ' keys can use the whole height.
        If Desktop_Height > 240 Then
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Else
            FormBorderStyle = Windows.Forms.FormBorderStyle.None
        End If

        ' Portrait grid of 8 by 7 = 56 cells (0 to 55). The space bar spans 50 to 54, OK covers 31
        ' and 39 (column 7, rows 3 and 4), and the toggle is cell 55, the last cell. These indexes
        ' must match the ones in GetButtonLabelFromIndex and the coloured tiles in OnPaint.
        If HochKant Then
            buttonsPerRow = 8
            buttonsPerColumn = 7
            spacebarStart = 50
            spacebarEnd = 54
            okIndex = 31
            okIndex2 = 39
            ToggleIndex = 55
        Else
            ' Landscape grid of 11 by 5 = 55 cells (0 to 54). The space bar spans 49 to 52 and the
            ' toggle is 53. OK covers 43 and 54 (column 10, rows 3 and 4).
            buttonsPerRow = 11
            buttonsPerColumn = 5
            spacebarStart = 49
            spacebarEnd = 52
            okIndex = 43
            okIndex2 = 54
            ToggleIndex = 53
        End If

        ' The client size is the grid size in cells times the cell edge times the factor. Example:
        ' landscape, TasteHeight 30, factor 2 gives 11 * 30 * 2 = 660 by 7 * 30 * 2 = 420, and
        ' TasteHeight becomes 60. With a factor of exactly 1, portrait gives 8 * 30 = 240 by 9 *
        ' 30 = 270.
        If Faktor <> 1 Then
            'Größerer Zoom
            If Faktor < 1 Then Faktor = 1
            ButtonCountX = Me.buttonsPerRow * Me.TasteHeight * Faktor
            ButtonCountY = (buttonsPerColumn + 2) * Me.TasteHeight * Faktor
            ' Under Option Strict Off the Single product is rounded back to Integer, so a factor
            ' of 2.5 turns 30 into 75. Every later position is derived from this scaled value.
            TasteHeight *= Faktor
            myFactor = Faktor
        Else
            ButtonCountX = Me.buttonsPerRow * Me.TasteHeight
            ButtonCountY = (buttonsPerColumn + 2) * Me.TasteHeight
            myFactor = Faktor
        End If

        ' Sets the client area, not the outer size. OnLoad later centres using Width and Height,
        ' which include the border when there is one.
        Me.ClientSize = New Size(ButtonCountX, ButtonCountY)

        Try

            'UPGRADE_ISSUE: Konstruktor 'System.Windows.Forms.ComboBox.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
            Me.cmbUsername = New System.Windows.Forms.ComboBox
            ' Row 0: the name combo box spans the full width and one cell height. It keeps the
            ' default editable style, so exTasteGedrückt can also type a name into it.
            With Me.cmbUsername
                .Location = New Point(0, 0)

                .Size = New Drawing.Size(Me.ClientSize.Width, TasteHeight)

                Dim Button_Start As Integer = Me.ClientSize.Height - TasteHeight
                If Button_Start < 300 Then Button_Start = 300
                Dim scaleFactor As Drawing.SizeF = New Drawing.SizeF(myFactor, myFactor)


                .Scale(scaleFactor)

                .BackColor = Color.Black
                .ForeColor = Color.Yellow
                ' The font is scaled by the factor, so the field text grows with the keys.
                .Font = New Font(FontFamily.GenericSansSerif, 12 * Faktor, FontStyle.Bold)


                ' The constructor's name is placed as the initial text; the list filled below may
                ' then change it by selecting an entry.
                .Text = Me.m_Username
            End With

            'UPGRADE_WARNING: Hinzufügen des Delegaten Me.GotFocus = AddressOf Me.Control_GotFocus verursacht ein Speicherleck. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FAED387D-0524-465E-B67A-F158F7BFA9D9"'
            AddHandler Me.cmbUsername.GotFocus, AddressOf Me.Control_GotFocus


            'UPGRADE_ISSUE: Konstruktor 'System.Windows.Forms.TextBox.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
            Me.TextAnzeige = New System.Windows.Forms.TextBox
            ' Row 1: the password box sits one cell below the combo box, at the same width.
            With Me.TextAnzeige
                .Location = New Point(0, TasteHeight)

                .Size = New Drawing.Size(Me.ClientSize.Width, TasteHeight)

                .BackColor = Color.Black
                .ForeColor = Color.FromArgb(20, 255, 20)
                .Font = New Font(FontFamily.GenericSansSerif, 12 * Faktor, FontStyle.Bold)

                ' The initial password is shown fully selected. exTasteGedrückt removes the
                ' selection before inserting, so the first letter typed replaces the whole preset
                ' text; a backspace deletes it all.
                .Text = Me.m_Text
                .MaxLength = Me.m_MaxLänge
                .SelectionStart = 0
                .SelectionLength = Me.m_Text.Length
                ' Input is masked with '*'. Passwort still returns the real text from this box.
                .PasswordChar = "*"

                .Height = TextAnzeige.Height + 3
            End With
            'UPGRADE_WARNING: Hinzufügen des Delegaten Me.GotFocus = AddressOf Me.Control_GotFocus verursacht ein Speicherleck. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FAED387D-0524-465E-B67A-F158F7BFA9D9"'
            AddHandler Me.TextAnzeige.GotFocus, AddressOf Me.Control_GotFocus


            ' In LDAP mode the list has a single entry: the first user's name, or an empty entry
            ' when LDAP_HideAdmin is set. Other names can only be typed into the combo box.
            If LDAP Then
                If LDAP_HideAdmin Then
                    cmbUsername.Items.Add("")
                Else
                    cmbUsername.Items.Add([Global].BenutzerVerwaltung(0).Benutzername)
                End If
                ' Selecting before the handler is attached keeps this first selection from moving
                ' focus through cmbUsername_SelectedIndexChanged.
                cmbUsername.SelectedIndex = 0
                'UPGRADE_WARNING: Hinzufügen des Delegaten cmbUsername.SelectedIndexChanged verursacht ein Speicherleck. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FAED387D-0524-465E-B67A-F158F7BFA9D9"'
                AddHandler cmbUsername.SelectedIndexChanged, AddressOf cmbUsername_SelectedIndexChanged
            Else
                ' Index is the combo position of the entry matching m_Username, defaulting to the
                ' first entry. ComboboxAktiveMitarbeiter counts only the entries actually added,
                ' so skipped accounts do not shift the positions.
                Dim Index As Integer = 0
                Dim ComboboxAktiveMitarbeiter As Integer = 0


                ' Scans user slots 0 to 32. Slots with no name or with an inactive account are
                ' skipped. Example: slot 0 active, slot 1 inactive, slot 2 active and equal to
                ' m_Username gives two entries and Index 1.
                For n As Integer = 0 To 32
                    Dim Mitarbeitername As String = [Global].BenutzerVerwaltung(n).Benutzername
                    If Not Mitarbeitername Is Nothing Then
                        If [Global].BenutzerVerwaltung(n).BenutzerAccountAktiv Then
                            ' Slot 0 appears as an empty entry when USERMANAGEMENT_HideAdmin is
                            ' set. It still takes a list position, so later indexes stay aligned.
                            If n = 0 AndAlso USERMANAGEMENT_HideAdmin Then
                                cmbUsername.Items.Add("")
                            Else
                                cmbUsername.Items.Add([Global].BenutzerVerwaltung(n).Benutzername)
                            End If

                            ' The comparison uses the stored account name even when slot 0 is
                            ' displayed empty, so a hidden first account can still be preselected
                            ' by name.
                            If [Global].BenutzerVerwaltung(n).Benutzername = m_Username Then Index = ComboboxAktiveMitarbeiter
                            ComboboxAktiveMitarbeiter += 1
                        End If
                    Else
                    End If
                Next n

                ' With no active account the list is empty, and no entry is selected.
                If cmbUsername.Items.Count > 0 Then cmbUsername.SelectedIndex = Index

                'UPGRADE_WARNING: Hinzufügen des Delegaten cmbUsername.SelectedIndexChanged verursacht ein Speicherleck. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FAED387D-0524-465E-B67A-F158F7BFA9D9"'
                AddHandler cmbUsername.SelectedIndexChanged, AddressOf cmbUsername_SelectedIndexChanged
            End If

            ' Both fields are added only after their setup above, so their GotFocus handlers are
            ' already attached and Control_GotFocus records whichever of them receives focus
            ' first.
            Me.Controls.Add(Me.cmbUsername)

            Me.Controls.Add(Me.TextAnzeige)
            Me.BringToFront()
            ' Focusing the password box makes it m_activeControl through Control_GotFocus, so the
            ' first key goes into the password.
            Me.TextAnzeige.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After a user is picked from the list, focus goes back to the password box, so the next key
    ''' types the password rather than editing the name.
    ''' </summary>
    Private Sub cmbUsername_SelectedIndexChanged(sender As Object, e As EventArgs)
        TextAnzeige.Focus()
    End Sub

    ''' <summary>
    ''' Applies one key label to the field that last had focus. BS, CLR, OK and ESC and the toggle
    ''' labels are commands; any other text is inserted at the caret. It is reached from mouse
    ''' releases (frmAlpha_MouseUp) and from Enter/Escape in frmAlpha_KeyUp.
    ''' </summary>
    Public Sub exTasteGedrückt(ByVal taste As String)
        ' Keys are ignored until OnLoad has finished and while neither field has had focus yet.
        If Not FertischGeladen Then Exit Sub
        If Not m_activeControl Is Nothing Then
            Dim bChanged As Boolean = False

            Dim cursorPos As Integer
            Dim selectionLength As Integer

            ' In the combo box the caret is taken as the text end and no selection is used, so
            ' keys always append there and backspace always removes the last character.
            If m_activeControl Is cmbUsername Then
                m_Text = cmbUsername.Text
                cursorPos = m_Text.Length
            ElseIf m_activeControl Is TextAnzeige Then
                ' The password box supplies the real caret position and selection, so editing
                ' happens in the middle of the text when the caret was moved there.
                m_Text = TextAnzeige.Text
                cursorPos = TextAnzeige.SelectionStart
                selectionLength = TextAnzeige.SelectionLength
            End If

            ' cursorPos ends one less than the final caret because the write-back below sets
            ' SelectionStart to cursorPos + 1. This is why the backspace paths subtract while
            ' insertion leaves it unchanged.
            Select Case taste
                ' Backspace on an empty field changes nothing and returns before the write-back.
                Case "BS"
                    If m_Text.Length = 0 Then
                        Exit Sub
                    End If

                    ' With a selection, the selected text is removed and the caret lands at the
                    ' selection start (cursorPos - 1, then + 1). A failing Remove leaves the text
                    ' as it was.
                    If selectionLength > 0 Then
                        Try
                            m_Text = m_Text.Remove(cursorPos, selectionLength)
                            cursorPos = cursorPos - 1
                        Catch
                        End Try
                    Else
                        ' Without a selection, the character before the caret is removed. Example:
                        ' "abc" with the caret at 3 becomes "ab", cursorPos becomes 1, and the
                        ' caret ends at 2. At position 0 nothing is removed and the caret stays at
                        ' 0.
                        If cursorPos > 0 Then
                            m_Text = m_Text.Remove(cursorPos - 1, 1)
                            cursorPos = cursorPos - 2
                        Else
                            cursorPos = cursorPos - 1
                        End If
                    End If

                ' OK and ESC only set DialogResult; when the form is shown modally this ends the
                ' dialog, and the text is still written back unchanged below.
                Case "OK"
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Case "ESC"
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                ' Clears the whole field; the caret position is not reset here.
                Case "CLR"
                    m_Text = ""
                ' The toggle labels switch the key table and set bChanged, so the field text is
                ' not rewritten for this key.
                Case Table1, Table2, Table3
                    toggleCase()
                    bChanged = True


                Case Else
                    ' Typing is refused when the text has reached m_MaxLänge; with m_MaxLänge at 0
                    ' the check never applies.
                    If m_Text.Length = m_MaxLänge And m_MaxLänge > 0 Then
                        Exit Sub
                    End If

                    ' A selection is replaced: it is removed before the new text goes in at its
                    ' start. Example: "ab" with "a" selected and key "X" gives "Xb" with the caret
                    ' at 1.
                    If selectionLength > 0 Then
                        Try
                            m_Text = m_Text.Remove(cursorPos, selectionLength)
                        Catch
                        End Try
                    End If

                    ' The label is inserted as a whole; the normal keys all return one character,
                    ' which is why the caret moves by exactly one in the write-back.
                    m_Text = m_Text.Insert(cursorPos, taste)
            End Select


            ' Writes the edited text back to the same field it was read from. In the password box
            ' the caret is placed after the edit with no selection.
            If Not bChanged Then
                If m_activeControl Is cmbUsername Then
                    cmbUsername.Text = m_Text
                ElseIf m_activeControl Is TextAnzeige Then
                    TextAnzeige.Text = m_Text
                    TextAnzeige.SelectionStart = cursorPos + 1
                    TextAnzeige.SelectionLength = 0
                End If
            End If


        End If
    End Sub


    ''' <summary>
    ''' Clears the visibility flag and turns the status bar timer back on, undoing what OnLoad
    ''' switched off. Both timers of this form are stopped so they stop raising Tick.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        frmAlphaCode.Sichtbar = False
        fr.m_statusleiste.Timer1.Enabled = True
        VonAussenSchliessenUeberwachung.Enabled = False
        TimerToFront.Enabled = False
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so frmAlphaCode_Load has already run TastenErstellen and
    ''' created both timers. Because of that, the size used for centring is final and the close
    ''' monitor below can be configured.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' The mouse pointer is hidden while the dialog is open when the global MouseUnsichtbar
        ' setting asks for it.
        If MouseUnsichtbar Then ModAPIWrapper.ShowCursor(0)

        ' Centres the form in the desktop area and keeps at least 1 pixel from its top-left
        ' corner. Example: desktop at X 0 with width 800 and a form 666 wide gives x = 67.
        Dim xl As Integer = glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2)
        Dim yl As Integer = glb_DesktopY + CInt((glb_DesktopH - Me.Height) / 2)
        If xl < 1 Then xl = 1
        If yl < 1 Then yl = 1
        Me.Location = New Point(xl, yl)

        frmAlphaCode.Sichtbar = True


        'UPGRADE_ISSUE: Aufruf der DLL-%1-Methode "%2" wurde in .NET nicht aktualisiert. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="670C5BBD-F852-44F0-A187-67BC37AB21B5"'
        Call ModAPIWrapper.SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), ModAPIWrapper.HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

        ' From here on exTasteGedrückt accepts keys.
        FertischGeladen = True

        ' The status bar timer is paused while the dialog is open; OnClosed enables it again.
        fr.m_statusleiste.Timer1.Enabled = False

        ' The close monitor checks the global close flag every 100 ms from now on.
        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
        SetIcon(Me)
        TextAnzeige.Focus()
    End Sub

    ''' <summary>
    ''' Shared GotFocus handler of both fields; whichever got focus last becomes the target of
    ''' on-screen keys.
    ''' </summary>
    Private Sub Control_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        m_activeControl = DirectCast(sender, Windows.Forms.Control)
    End Sub

    ''' <summary>
    ''' Each time the form is activated the password box gets focus again, so returning to the
    ''' dialog resumes password entry.
    ''' </summary>
    Private Sub frmAlphaCode_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        TextAnzeige.Focus()

    End Sub

    ''' <summary>
    ''' Handles typed characters before the focused field sees them (KeyPreview is on). Enter sets
    ''' OK, while Escape sets Abort here. Escape is also handled in frmAlpha_KeyUp, which goes
    ''' through exTasteGedrückt and sets Cancel.
    ''' </summary>
    Private Sub frmAlpha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar.ToString

            Case Chr(27)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort

            Case Chr(13)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            ' Backspace is left alone: the event is not marked handled, so the focused text box
            ' processes it normally.
            Case Chr(8)
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Maps the physical Escape and Enter keys to the on-screen ESC and OK commands, which only
    ''' take effect once the form is loaded and a field has had focus.
    ''' </summary>
    Private Sub frmAlpha_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Call exTasteGedrückt("ESC")
        End If
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            Call exTasteGedrückt("OK")
        End If
        If e.KeyCode = Windows.Forms.Keys.Delete Then Exit Sub
    End Sub
    Private Sub frmAlphaCode_Paint(ByVal Sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myPen As Pen = New Pen(System.Drawing.Color.Red)
        e.Graphics.DrawRectangle(myPen, 0, 0, Width - 1, Height - 1)
        myPen.Dispose()
        myPen = Nothing
    End Sub
    'UPGRADE_NOTE: Das Objekt e konnte nicht gelöscht werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Public Overridable Overloads Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Lets outside code feed a press into the same handler as a real mouse event; the sender
        ' is passed as Nothing and is not used.
        frmAlpha_MouseDown(Nothing, e)
    End Sub
    'UPGRADE_NOTE: Das Objekt e konnte nicht gelöscht werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Public Overridable Overloads Sub ProcessMoveEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    'UPGRADE_NOTE: Das Objekt e konnte nicht gelöscht werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Public Overridable Overloads Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Passes an outside release to the normal release handler, which then enters the key
        ' chosen by the last press.
        frmAlpha_MouseUp(Nothing, e)
    End Sub

    ''' <summary>
    ''' Merkt sich die Taste unter dem Mauszeiger (Zelle im Raster der Tasten unter Name und
    ''' Passwort, wie OnPaint sie zeichnet); frmAlpha_MouseUp gibt sie dann ein.
    ''' </summary>
    Private Sub frmAlpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Clears any previous pressed key first, so a press outside the grid leaves nothing to
            ' enter on release.
            _pressedButtonText = String.Empty
            _clickedButtonRect = Drawing.Rectangle.Empty
            Dim zelle As Integer = Me.TasteHeight
            ' Presses above the grid (the two field rows) or with no cell size are ignored.
            If zelle <= 0 OrElse e.X < 0 OrElse e.Y < 2 * zelle Then Exit Sub
            ' Integer division gives the cell. Example: TasteHeight 30, landscape, a press at (95,
            ' 100) gives column 3 and row (100 - 60) \ 30 = 1, so index 1 * 11 + 3 = 14, which is
            ' "D", "d" or empty depending on the key table.
            Dim spalte As Integer = e.X \ zelle, zeile As Integer = (e.Y - 2 * zelle) \ zelle
            ' Presses to the right of or below the grid are ignored.
            If spalte >= buttonsPerRow OrElse zeile >= buttonsPerColumn Then Exit Sub
            ' Each cell of the wide space bar and both cells of the OK key map to their own index,
            ' and GetButtonLabelFromIndex returns the same label for all of them. A cell with an
            ' empty label enters nothing on release.
            _pressedButtonText = GetButtonLabelFromIndex(zeile * buttonsPerRow + spalte)
            ' The highlight rectangle is one cell at the pressed position, shifted down two rows
            ' to form coordinates; for the example above it is (90, 90, 30, 30).
            _clickedButtonRect = New Drawing.Rectangle(spalte * zelle, (zeile + 2) * zelle, zelle, zelle)
            ' Repainting only this cell makes OnPaint draw the pressed-key highlight there.
            Me.Invalidate(_clickedButtonRect)
        Catch ex As Exception
            _clickedButtonRect = Drawing.Rectangle.Empty
            _pressedButtonText = String.Empty
        End Try
    End Sub

    Private Sub frmAlpha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

            ' Only the left button enters keys.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Static locals keep their values between calls for this form: the position and
                ' time of the last release that was handled.
                Static MouseDownX As Integer = 0
                Static MouseDownY As Integer = 0
                Static LastClickTime As DateTime = Now
                ' A release at exactly the same coordinates within 80 ms of the last handled one
                ' is discarded. It only removes the highlight, and LastClickTime is not updated in
                ' that case.
                If MouseDownX = e.X AndAlso MouseDownY = e.Y Then
                    If LastClickTime.AddMilliseconds(80) > Now Then
                        If Not _clickedButtonRect.IsEmpty Then
                            Me.Invalidate(_clickedButtonRect)
                        End If
                        _clickedButtonRect = Drawing.Rectangle.Empty
                        Exit Sub
                    End If
                Else
                    MouseDownX = e.X
                    MouseDownY = e.Y
                End If

                ' The timestamp is renewed only for releases that go on to enter their key.
                LastClickTime = Now

                ' The label chosen at press time is entered even if the pointer moved before
                ' release; empty and Nothing labels enter nothing.
                If Not _pressedButtonText Is Nothing AndAlso _pressedButtonText <> String.Empty Then
                    Me.exTasteGedrückt(_pressedButtonText)
                    If Not _clickedButtonRect.IsEmpty Then
                        Me.Invalidate(_clickedButtonRect)
                    End If
                End If

                ' The highlight is cleared right after the Invalidate call, so the queued repaint
                ' draws the cell without it.
                _clickedButtonRect = Drawing.Rectangle.Empty
                _pressedButtonText = String.Empty
            End If

        Catch ex As Exception
            _clickedButtonRect = Drawing.Rectangle.Empty
            _pressedButtonText = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Label of the key under the pointer, kept from press until release.
    ''' </summary>
    Private _pressedButtonText As String
    ''' <summary>
    ''' Current key table, 0, 1 or 2. It selects both the labels returned by GetButtonLabelFromIndex
    ''' and which cached keyboard bitmap OnPaint shows.
    ''' </summary>
    Private _iKeyTable As Integer
    ''' <summary>
    ''' Cell shown as pressed; empty when no key is held.
    ''' </summary>
    Private _clickedButtonRect As Drawing.Rectangle
    ''' <summary>
    ''' One cached keyboard image per key table (table 0, 1 and 2), built on first use in OnPaint
    ''' and reused for the life of the form.
    ''' </summary>
    Private _bmpKeyboard As Bitmap
    Private _bmpKeyboardLowerCase As Bitmap
    Private _bmpKeyboardSpecial As Bitmap
    Private m_originalSize As Size
    Private m_gestureEndPoint As Point
    Private m_referencePoint As Point
    Private m_sizing As Boolean
    Private m_sizeChanged As Boolean
    Private m_initZoomDist As Integer
    Private m_zoomedTasteHeight As Integer
    Private m_xDiff As Integer
    Private m_yDiff As Integer
    Private m_lastZoomRefresh As DateTime
    Private m_zoomTimespan As TimeSpan
    Private _bmpZoom As Bitmap
    ''' <summary>
    ''' Cycles the key table 0, 1, 2, 0. The full repaint then shows the cached image of the new
    ''' table or builds it on first use.
    ''' </summary>
    Private Sub toggleCase()
        _iKeyTable += 1
        If _iKeyTable > 2 Then _iKeyTable = 0
        ' Code entfernt - neu zeichnen wird durch .Invalidate () bewirkt
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Returns the text of a grid cell for the current orientation and key table: one character for
    ''' ordinary keys, BS, CLR, OK, ESC or a toggle label for commands, and an empty string for
    ''' unused cells. Indexes outside the grid also give an empty string. The nested table switches
    ''' have no default, so a table value other than 0 to 2 returns Nothing; callers check for that.
    ''' </summary>
    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String
        ' Portrait layout, 8 per row: row 0 is 1 to 5, "!", "?" and BS; row 1 is 6 to 0, "/", "="
        ' and CLR; row 2 is A to G and ESC; row 3 is H to N and OK; row 4 is O to U and OK; row 5
        ' is V to Z, "<", ">" and "."; row 6 is "-", "#", the space bar and the toggle key.
        If HochKant Then
            Select Case buttonIndex
                Case 0
                    Select Case _iKeyTable
                        Case 0 : Return "1"
                        Case 1 : Return "!"
                        Case 2 : Return ""
                    End Select

                Case 1
                    Select Case _iKeyTable
                        Case 0 : Return "2"
                        Case 1 : Return """"
                        Case 2 : Return "²"
                    End Select

                Case 2
                    Select Case _iKeyTable
                        Case 0 : Return "3"
                        Case 1 : Return "§"
                        Case 2 : Return "³"
                    End Select

                Case 3
                    Select Case _iKeyTable
                        Case 0 : Return "4"
                        Case 1 : Return "$"
                        Case 2 : Return ""
                    End Select

                Case 4
                    Select Case _iKeyTable
                        Case 0 : Return "5"
                        Case 1 : Return "%"
                        Case 2 : Return ""
                    End Select

                Case 5
                    Return "!"

                Case 6
                    Return "?"

                Case 7
                    Return "BS"

                Case 8
                    Select Case _iKeyTable
                        Case 0 : Return "6"
                        Case 1 : Return "&"
                        Case 2 : Return ""
                    End Select

                Case 9
                    Select Case _iKeyTable
                        Case 0 : Return "7"
                        Case 1 : Return "/"
                        Case 2 : Return "{"
                    End Select

                Case 10
                    Select Case _iKeyTable
                        Case 0 : Return "8"
                        Case 1 : Return "("
                        Case 2 : Return "["
                    End Select

                Case 11
                    Select Case _iKeyTable
                        Case 0 : Return "9"
                        Case 1 : Return ")"
                        Case 2 : Return "]"
                    End Select

                Case 12
                    Select Case _iKeyTable
                        Case 0 : Return "0"
                        Case 1 : Return "+"
                        Case 2 : Return "}"
                    End Select

                Case 13
                    Select Case _iKeyTable
                        Case 0 : Return "/"
                        Case 1 : Return "\"
                        Case 2 : Return "|"
                    End Select

                Case 14
                    Return "="

                Case 15
                    Return "CLR"

                Case 16
                    Select Case _iKeyTable
                        Case 0 : Return "A"
                        Case 1 : Return "a"
                        Case 2 : Return "ä"
                    End Select

                Case 17
                    Select Case _iKeyTable
                        Case 0 : Return "B"
                        Case 1 : Return "b"
                        Case 2 : Return "Ä"
                    End Select

                Case 18
                    Select Case _iKeyTable
                        Case 0 : Return "C"
                        Case 1 : Return "c"
                        Case 2 : Return ""
                    End Select

                Case 19
                    Select Case _iKeyTable
                        Case 0 : Return "D"
                        Case 1 : Return "d"
                        Case 2 : Return ""
                    End Select

                Case 20
                    Select Case _iKeyTable
                        Case 0 : Return "E"
                        Case 1 : Return "e"
                        Case 2 : Return ""
                    End Select

                Case 21
                    Select Case _iKeyTable
                        Case 0 : Return "F"
                        Case 1 : Return "f"
                        Case 2 : Return ""
                    End Select

                Case 22
                    Select Case _iKeyTable
                        Case 0 : Return "G"
                        Case 1 : Return "g"
                        Case 2 : Return ""
                    End Select

                Case 23
                    Return "ESC"

                Case 24
                    Select Case _iKeyTable
                        Case 0 : Return "H"
                        Case 1 : Return "h"
                        Case 2 : Return ""
                    End Select

                Case 25
                    Select Case _iKeyTable
                        Case 0 : Return "I"
                        Case 1 : Return "i"
                        Case 2 : Return ""
                    End Select

                Case 26
                    Select Case _iKeyTable
                        Case 0 : Return "J"
                        Case 1 : Return "j"
                        Case 2 : Return ""
                    End Select

                Case 27
                    Select Case _iKeyTable
                        Case 0 : Return "K"
                        Case 1 : Return "k"
                        Case 2 : Return ""
                    End Select

                Case 28
                    Select Case _iKeyTable
                        Case 0 : Return "L"
                        Case 1 : Return "l"
                        Case 2 : Return ""
                    End Select

                Case 29
                    Select Case _iKeyTable
                        Case 0 : Return "M"
                        Case 1 : Return "m"
                        Case 2 : Return ""
                    End Select

                Case 30
                    Select Case _iKeyTable
                        Case 0 : Return "N"
                        Case 1 : Return "n"
                        Case 2 : Return ""
                    End Select

                ' Both halves of the tall OK key return OK, so a press on either cell confirms.
                Case 31, 39
                    Return "OK"

                Case 32
                    Select Case _iKeyTable
                        Case 0 : Return "O"
                        Case 1 : Return "o"
                        Case 2 : Return "ö"
                    End Select

                Case 33
                    Select Case _iKeyTable
                        Case 0 : Return "P"
                        Case 1 : Return "p"
                        Case 2 : Return "Ö"
                    End Select

                Case 34
                    Select Case _iKeyTable
                        Case 0 : Return "Q"
                        Case 1 : Return "q"
                        Case 2 : Return "@"
                    End Select

                Case 35
                    Select Case _iKeyTable
                        Case 0 : Return "R"
                        Case 1 : Return "r"
                        Case 2 : Return ""
                    End Select

                Case 36
                    Select Case _iKeyTable
                        Case 0 : Return "S"
                        Case 1 : Return "s"
                        Case 2 : Return "ß"
                    End Select

                Case 37
                    Select Case _iKeyTable
                        Case 0 : Return "T"
                        Case 1 : Return "t"
                        Case 2 : Return ""
                    End Select

                Case 38
                    Select Case _iKeyTable
                        Case 0 : Return "U"
                        Case 1 : Return "u"
                        Case 2 : Return "ü"
                    End Select


                Case 40
                    Select Case _iKeyTable
                        Case 0 : Return "V"
                        Case 1 : Return "v"
                        Case 2 : Return "Ü"
                    End Select

                Case 41
                    Select Case _iKeyTable
                        Case 0 : Return "W"
                        Case 1 : Return "w"
                        Case 2 : Return ""
                    End Select


                Case 42
                    Select Case _iKeyTable
                        Case 0 : Return "X"
                        Case 1 : Return "x"
                        Case 2 : Return ""
                    End Select

                Case 43
                    Select Case _iKeyTable
                        Case 0 : Return "Y"
                        Case 1 : Return "y"
                        Case 2 : Return ""
                    End Select

                Case 44
                    Select Case _iKeyTable
                        Case 0 : Return "Z"
                        Case 1 : Return "z"
                        Case 2 : Return ""
                    End Select

                Case 45
                    Return "<"

                Case 46
                    Return ">"

                Case 47
                    Return "."

                Case 48
                    Return "-"

                Case 49
                    Return "#"

                ' All five space bar cells type a single space, which keeps the wide key active
                ' along its whole length.
                Case 50 To 54
                    Return " "

                ' The toggle key shows the name of the current table; exTasteGedrückt treats all
                ' three names as the toggle command.
                Case 55
                    Select Case _iKeyTable
                        Case 0 : Return Table1
                        Case 1 : Return Table2
                        Case 2 : Return Table3
                        Case Else : Return Table1
                    End Select

                Case Else
                    Return String.Empty
            End Select
        Else
            ' Landscape layout, 11 per row: row 0 is 1 to 0 and BS; row 1 is A to J and CLR; row 2
            ' is K to T and ESC; row 3 is U to Z, ".", "-", "#", "=" and OK; row 4 is "!", "?",
            ' "/", "<", ">", the space bar, the toggle key and OK.
            Select Case buttonIndex
                Case 0
                    Select Case _iKeyTable
                        Case 0 : Return "1"
                        Case 1 : Return "!"
                        Case 2 : Return ""
                    End Select

                Case 1
                    Select Case _iKeyTable
                        Case 0 : Return "2"
                        Case 1 : Return """"
                        Case 2 : Return "²"
                    End Select

                Case 2
                    Select Case _iKeyTable
                        Case 0 : Return "3"
                        Case 1 : Return "§"
                        Case 2 : Return "³"
                    End Select

                Case 3
                    Select Case _iKeyTable
                        Case 0 : Return "4"
                        Case 1 : Return "$"
                        Case 2 : Return ""
                    End Select

                Case 4
                    Select Case _iKeyTable
                        Case 0 : Return "5"
                        Case 1 : Return "%"
                        Case 2 : Return ""
                    End Select

                Case 5
                    Select Case _iKeyTable
                        Case 0 : Return "6"
                        Case 1 : Return "&"
                        Case 2 : Return ""
                    End Select

                Case 6
                    Select Case _iKeyTable
                        Case 0 : Return "7"
                        Case 1 : Return "/"
                        Case 2 : Return "{"
                    End Select

                Case 7
                    Select Case _iKeyTable
                        Case 0 : Return "8"
                        Case 1 : Return "("
                        Case 2 : Return "["
                    End Select

                Case 8
                    Select Case _iKeyTable
                        Case 0 : Return "9"
                        Case 1 : Return ")"
                        Case 2 : Return "]"
                    End Select

                Case 9
                    Select Case _iKeyTable
                        Case 0 : Return "0"
                        Case 1 : Return "="
                        Case 2 : Return "}"
                    End Select

                Case 10
                    Return "BS"

                Case 11
                    Select Case _iKeyTable
                        Case 0 : Return "A"
                        Case 1 : Return "a"
                        Case 2 : Return "ä"
                    End Select

                Case 12
                    Select Case _iKeyTable
                        Case 0 : Return "B"
                        Case 1 : Return "b"
                        Case 2 : Return "Ä"
                    End Select

                Case 13
                    Select Case _iKeyTable
                        Case 0 : Return "C"
                        Case 1 : Return "c"
                        Case 2 : Return ""
                    End Select

                Case 14
                    Select Case _iKeyTable
                        Case 0 : Return "D"
                        Case 1 : Return "d"
                        Case 2 : Return ""
                    End Select

                Case 15
                    Select Case _iKeyTable
                        Case 0 : Return "E"
                        Case 1 : Return "e"
                        Case 2 : Return "€"
                    End Select

                Case 16
                    Select Case _iKeyTable
                        Case 0 : Return "F"
                        Case 1 : Return "f"
                        Case 2 : Return ""
                    End Select

                Case 17
                    Select Case _iKeyTable
                        Case 0 : Return "G"
                        Case 1 : Return "g"
                        Case 2 : Return ""
                    End Select

                Case 18
                    Select Case _iKeyTable
                        Case 0 : Return "H"
                        Case 1 : Return "h"
                        Case 2 : Return ""
                    End Select

                Case 19
                    Select Case _iKeyTable
                        Case 0 : Return "I"
                        Case 1 : Return "i"
                        Case 2 : Return ""
                    End Select

                Case 20
                    Select Case _iKeyTable
                        Case 0 : Return "J"
                        Case 1 : Return "j"
                        Case 2 : Return ""
                    End Select

                Case 21
                    Return "CLR"

                Case 22
                    Select Case _iKeyTable
                        Case 0 : Return "K"
                        Case 1 : Return "k"
                        Case 2 : Return ""
                    End Select

                Case 23
                    Select Case _iKeyTable
                        Case 0 : Return "L"
                        Case 1 : Return "l"
                        Case 2 : Return ""
                    End Select

                Case 24
                    Select Case _iKeyTable
                        Case 0 : Return "M"
                        Case 1 : Return "m"
                        Case 2 : Return "µ"
                    End Select

                Case 25
                    Select Case _iKeyTable
                        Case 0 : Return "N"
                        Case 1 : Return "n"
                        Case 2 : Return ""
                    End Select

                Case 26
                    Select Case _iKeyTable
                        Case 0 : Return "O"
                        Case 1 : Return "o"
                        Case 2 : Return "ö"
                    End Select

                Case 27
                    Select Case _iKeyTable
                        Case 0 : Return "P"
                        Case 1 : Return "p"
                        Case 2 : Return "Ö"
                    End Select

                Case 28
                    Select Case _iKeyTable
                        Case 0 : Return "Q"
                        Case 1 : Return "q"
                        Case 2 : Return "@"
                    End Select

                Case 29
                    Select Case _iKeyTable
                        Case 0 : Return "R"
                        Case 1 : Return "r"
                        Case 2 : Return ""
                    End Select

                Case 30
                    Select Case _iKeyTable
                        Case 0 : Return "S"
                        Case 1 : Return "s"
                        Case 2 : Return "ß"
                    End Select

                Case 31
                    Select Case _iKeyTable
                        Case 0 : Return "T"
                        Case 1 : Return "t"
                        Case 2 : Return ""
                    End Select

                Case 32
                    Return "ESC"

                Case 33
                    Select Case _iKeyTable
                        Case 0 : Return "U"
                        Case 1 : Return "u"
                        Case 2 : Return "ü"
                    End Select

                Case 34
                    Select Case _iKeyTable
                        Case 0 : Return "V"
                        Case 1 : Return "v"
                        Case 2 : Return "Ü"
                    End Select

                Case 35
                    Select Case _iKeyTable
                        Case 0 : Return "W"
                        Case 1 : Return "w"
                        Case 2 : Return ""
                    End Select

                Case 36
                    Select Case _iKeyTable
                        Case 0 : Return "X"
                        Case 1 : Return "x"
                        Case 2 : Return ""
                    End Select

                Case 37
                    Select Case _iKeyTable
                        Case 0 : Return "Y"
                        Case 1 : Return "y"
                        Case 2 : Return ""
                    End Select

                Case 38
                    Select Case _iKeyTable
                        Case 0 : Return "Z"
                        Case 1 : Return "z"
                        Case 2 : Return " "
                    End Select

                Case 39
                    Select Case _iKeyTable
                        Case 0 : Return "."
                        Case 1 : Return ":"
                        Case 2 : Return ";"
                    End Select

                Case 40
                    Select Case _iKeyTable
                        Case 0 : Return "-"
                        Case 1 : Return "_"
                        Case 2 : Return " "
                    End Select

                Case 41
                    Select Case _iKeyTable
                        Case 0 : Return "#"
                        Case 1 : Return "'"
                        Case 2 : Return "®"
                    End Select

                Case 42
                    Return "="

                ' Cells 43 and 54 form the tall OK key in the last column, rows 3 and 4.
                Case 43, 54
                    Return "OK"

                Case 44
                    Select Case _iKeyTable
                        Case 0 : Return "!"
                        Case 1 : Return ","
                        Case 2 : Return ";"
                    End Select

                Case 45
                    Select Case _iKeyTable
                        Case 0 : Return "?"
                        Case 1 : Return "*"
                        Case 2 : Return "~"
                    End Select

                Case 46
                    Select Case _iKeyTable
                        Case 0 : Return "/"
                        Case 1 : Return "\"
                        Case 2 : Return "|"
                    End Select

                Case 47
                    Select Case _iKeyTable
                        Case 0 : Return "<"
                        Case 1 : Return "^"
                        Case 2 : Return ""
                    End Select

                Case 48
                    Select Case _iKeyTable
                        Case 0 : Return ">"
                        Case 1 : Return "°"
                        Case 2 : Return ""
                    End Select

                ' Cells 49 to 52 make up the four-cell space bar.
                Case 49 To 52
                    Return " "

                Case 53
                    Select Case _iKeyTable
                        Case 0 : Return Table1
                        Case 1 : Return Table2
                        Case 2 : Return Table3
                        Case Else : Return Table1
                    End Select

                Case Else
                    Return String.Empty
            End Select
        End If
    End Function

    ''' <summary>
    ''' OnPaint covers the whole form with one finished bitmap, so the background is not erased
    ''' first; erasing would paint the area twice on every refresh.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Draws the keyboard of the current table into an off-screen frame, adds the pressed-key
    ''' highlight if any, and copies the frame to the screen in one call. The keyboard image for a
    ''' table is built only once; later paints reuse it. Fonts, brush and temporary bitmaps are
    ''' released in Finally.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim bmp As Bitmap = Nothing
        Dim bmpTaste As Bitmap = Nothing
        Dim bmpTasteCLR As Bitmap = Nothing
        Dim bmpTasteOK As Bitmap = Nothing
        Dim bmpTasteUmschalt As Bitmap = Nothing
        Dim bmpTasteEsc As Bitmap = Nothing
        Dim g As Graphics = Nothing
        Dim g2 As Graphics = Nothing

        Dim fontBig As Font = Nothing
        Dim fontSmall As Font = Nothing
        Dim fontSonder As Font = Nothing
        Dim textBrush As Brush = Nothing

        Try
            ' Local copies of the grid size with the same values TastenErstellen chose for the
            ' orientation.
            Dim buttonsPerRow As Integer
            Dim buttonsPerColumn As Integer

            If HochKant Then
                buttonsPerRow = 8
                buttonsPerColumn = 7
            Else
                buttonsPerRow = 11
                buttonsPerColumn = 5
            End If

            Dim keyboardWidth As Integer = buttonsPerRow * Me.TasteHeight * myFactor
            Dim keyboardHeight As Integer = buttonsPerColumn * Me.TasteHeight * myFactor

            ' The key image for the current table is built only when it does not exist yet;
            ' otherwise only the frame and the highlight below are drawn.
            If (_iKeyTable = 0 AndAlso _bmpKeyboard Is Nothing) OrElse (_iKeyTable = 1 AndAlso _bmpKeyboardLowerCase Is Nothing) OrElse (_iKeyTable = 2 AndAlso _bmpKeyboardSpecial Is Nothing) Then
                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                bmpTaste = New Bitmap(keyboardWidth, TasteHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                ' The plain key background is drawn once as a strip one row high and then copied
                ' to every row.
                g = Graphics.FromImage(bmpTaste)

                Call DrawEffect(g, Effekt_EingabeDialog, 0, 0, bmpTaste.Width, bmpTaste.Height, Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)

                g.Dispose()
                g = Nothing

                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                bmpTasteCLR = New Bitmap(TasteHeight, TasteHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g = Graphics.FromImage(bmpTasteCLR)

                Call DrawEffect(g, Effekt_EingabeDialog, 0, 0, bmpTasteCLR.Width, bmpTasteCLR.Height, Effekt_Farbe_CLR, Effekt_Farbe_CLR)

                g.Dispose()
                g = Nothing

                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                bmpTasteOK = New Bitmap(TasteHeight, TasteHeight * 2, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g = Graphics.FromImage(bmpTasteOK)

                Call DrawEffect(g, Effekt_EingabeDialog, 0, 0, bmpTasteOK.Width, bmpTasteOK.Height, Effekt_Farbe_OK, Effekt_Farbe_OK)

                g.Dispose()
                g = Nothing

                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                bmpTasteUmschalt = New Bitmap(TasteHeight, TasteHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g = Graphics.FromImage(bmpTasteUmschalt)

                Call DrawEffect(g, Effekt_EingabeDialog, 0, 0, bmpTasteUmschalt.Width, bmpTasteUmschalt.Height, Effekt_Farbe_Umschalt, Effekt_Farbe_Umschalt)

                g.Dispose()
                g = Nothing

                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                bmpTasteEsc = New Bitmap(TasteHeight, TasteHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g = Graphics.FromImage(bmpTasteEsc)

                Call DrawEffect(g, Effekt_EingabeDialog, 0, 0, bmpTasteEsc.Width, bmpTasteEsc.Height, Effekt_Farbe_ESC, Effekt_Farbe_ESC)

                g.Dispose()
                g = Nothing

                Select Case _iKeyTable
                    Case 0
                        'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                        _bmpKeyboard = New Bitmap(keyboardWidth, keyboardHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboard)

                    Case 1
                        'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                        _bmpKeyboardLowerCase = New Bitmap(keyboardWidth, keyboardHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboardLowerCase)

                    Case 2
                        'UPGRADE_ISSUE: Konstruktor 'System.Drawing.Bitmap.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                        _bmpKeyboardSpecial = New Bitmap(keyboardWidth, keyboardHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        g = Graphics.FromImage(_bmpKeyboardSpecial)
                End Select


                ' Every grid row first gets the plain strip; the coloured tiles are placed over it
                ' afterwards.
                For x As Integer = 0 To buttonsPerColumn - 1
                    g.DrawImage(bmpTaste, 0, x * TasteHeight)
                Next x

                ' In the last column, CLR goes in row 1, ESC in row 2 and OK over rows 3 and 4.
                ' These match cells 15/23/31 in portrait and 21/32/43 in landscape.
                g.DrawImage(bmpTasteCLR, (buttonsPerRow - 1) * TasteHeight, TasteHeight)
                g.DrawImage(bmpTasteOK, (buttonsPerRow - 1) * TasteHeight, 3 * TasteHeight)
                If HochKant Then

                Else
                    ' Only the landscape toggle key (column 9, row 4 = cell 53) gets a coloured
                    ' tile; the portrait toggle keeps the plain background.
                    g.DrawImage(bmpTasteUmschalt, (buttonsPerRow - 2) * TasteHeight, 4 * TasteHeight)
                End If
                g.DrawImage(bmpTasteEsc, (buttonsPerRow - 1) * TasteHeight, 2 * TasteHeight)

                ' These fonts are created only while building a key image. When the image was
                ' cached, they are still Nothing further down and get created there if a highlight
                ' needs them.
                fontBig = New Font(FontFamily.GenericSansSerif, 12.0F * myFactor, FontStyle.Regular)
                fontSmall = New Font(FontFamily.GenericSansSerif, 8.0F * myFactor, FontStyle.Regular)
                fontSonder = New Font("Wingdings", cShiftFontsize * myFactor, FontStyle.Regular)

                'UPGRADE_ISSUE: Konstruktor 'System.Drawing.SolidBrush.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                textBrush = New SolidBrush(System.Drawing.SystemColors.ControlText)

                ' Draws a border and label for each cell, walking column by column.
                For x As Integer = 0 To buttonsPerRow - 1
                    For y As Integer = 0 To buttonsPerColumn - 1
                        Dim strLabel As String

                        Dim buttonIndex As Integer = buttonsPerRow * y + x
                        Select Case buttonIndex
                            ' The first space bar cell draws one border across the whole bar; the
                            ' space bar shows no text.
                            Case Me.spacebarStart
                                Call Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight * (Me.spacebarEnd - Me.spacebarStart + 1), TasteHeight, 1)
                            ' The upper OK cell draws a border two cells tall. Its label is
                            ' centred on the line between the two cells: for TasteHeight 30 in row
                            ' 3 the text centre lies at 90 + 30 = 120, halfway down the 90-to-150
                            ' key.
                            Case Me.okIndex
                                Call Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight * 2, 1)

                                strLabel = GetButtonLabelFromIndex(buttonIndex)
                                If (Not strLabel Is Nothing) Then
                                    If strLabel <> String.Empty Then
                                        Dim textSize As SizeF
                                        textSize = g.MeasureString(strLabel, fontSmall)
                                        g.DrawString(strLabel, fontSmall, textBrush, CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2), CInt(y * TasteHeight + TasteHeight - textSize.Height / 2))
                                    End If
                                End If

                            ' Cells covered by the tall OK key or the wide space bar are skipped.
                            ' This relies on the earlier cases matching first, since spacebarStart
                            ' itself is also in that range.
                            Case Me.okIndex2, Me.spacebarStart + 1 To Me.spacebarEnd
                                ' do nothing

                            Case Me.ToggleIndex
                                ' The toggle key also gets a border two cells tall, and its label
                                ' uses the Wingdings font, placed at a third of the cell width
                                ' instead of the centre.
                                Call Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight * 2, 1)

                                strLabel = GetButtonLabelFromIndex(buttonIndex)
                                If (Not strLabel Is Nothing) Then
                                    If strLabel <> String.Empty Then
                                        Dim textSize As SizeF
                                        textSize = g.MeasureString(strLabel, fontSonder)
                                        g.DrawString(strLabel, fontSonder, textBrush, CInt(x * TasteHeight + TasteHeight / 3 - textSize.Width / 3), CInt(y * TasteHeight + (TasteHeight - textSize.Height) / 2))
                                    End If
                                End If

                            ' Every other key is one cell. Multi-character labels such as BS or
                            ' ESC use the small font and single characters the large one, centred
                            ' in the cell; cells with an empty label get only a border.
                            Case Else
                                Call Draw3DBorder(g, x * TasteHeight, y * TasteHeight, TasteHeight, TasteHeight, 1)

                                strLabel = GetButtonLabelFromIndex(buttonIndex)
                                If (Not strLabel Is Nothing) Then
                                    If strLabel <> String.Empty Then
                                        Dim textSize As SizeF
                                        If strLabel.Length > 1 Then
                                            textSize = g.MeasureString(strLabel, fontSmall)
                                            g.DrawString(strLabel, fontSmall, textBrush, CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2), CInt(y * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                        Else
                                            textSize = g.MeasureString(strLabel, fontBig)
                                            g.DrawString(strLabel, fontBig, textBrush, CInt(x * TasteHeight + TasteHeight / 2 - textSize.Width / 2), CInt(y * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                        End If
                                    End If
                                End If
                        End Select
                    Next y
                Next x

                ' The temporary tiles are no longer needed once copied into the cached image;
                ' setting them to Nothing keeps Finally from disposing them twice.
                g.Dispose()
                g = Nothing

                bmpTaste.Dispose()
                bmpTasteCLR.Dispose()
                bmpTasteOK.Dispose()
                bmpTasteUmschalt.Dispose()
                bmpTasteEsc.Dispose()

                bmpTaste = Nothing
                bmpTasteCLR = Nothing
                bmpTasteOK = Nothing
                bmpTasteUmschalt = Nothing
                bmpTasteEsc = Nothing
            End If


            ' The frame uses the form's outer size and starts black; the field rows are covered by
            ' the two child controls.
            bmp = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            g = Graphics.FromImage(bmp)
            g.Clear(Color.Black)

            ' The cached keyboard image is placed two cells down, below the combo box and password
            ' box.
            Select Case _iKeyTable
                Case 0
                    g.DrawImage(_bmpKeyboard, 0, 2 * TasteHeight)
                Case 1
                    g.DrawImage(_bmpKeyboardLowerCase, 0, 2 * TasteHeight)
                Case 2
                    g.DrawImage(_bmpKeyboardSpecial, 0, 2 * TasteHeight)
            End Select

            ' The pressed key is drawn on top of the cached image into this frame only, so the
            ' cached image itself never shows the highlight.
            If Not _clickedButtonRect.IsEmpty Then ' enlarge button?
                Dim enlargeSpace As Integer = 5.0F * myFactor
                ' Both offsets are rounded to Integer: with myFactor 1 the enlargement is 5 and
                ' the half is CInt(2.5) = 2 (rounded to even); with myFactor 2 they are 10 and 5.
                Dim enlargeSpaceHalf As Integer = 2.5 * myFactor
                Dim bmpPressed As New Bitmap(_clickedButtonRect.Width, _clickedButtonRect.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                g2 = Graphics.FromImage(bmpPressed)

                ' The highlight uses the same colour as the key's normal tile, chosen by the
                ' pressed label; the toggle labels take the toggle colour. The fill is drawn
                ' taller than the cell bitmap, so only the part inside the cell remains.
                Select Case _pressedButtonText
                    Case "CLR"
                        Call DrawEffect(g2, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + enlargeSpace, Effekt_Farbe_CLR, Effekt_Farbe_CLR)

                    Case "OK"
                        Call DrawEffect(g2, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + enlargeSpace, Effekt_Farbe_OK, Effekt_Farbe_OK)

                    Case "ESC"
                        Call DrawEffect(g2, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + enlargeSpace, Effekt_Farbe_ESC, Effekt_Farbe_ESC)

                    Case Table1, Table2, Table3
                        Call DrawEffect(g2, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + enlargeSpace, Effekt_Farbe_Umschalt, Effekt_Farbe_Umschalt)

                    Case Else
                        Call DrawEffect(g2, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + enlargeSpace, Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                End Select

                ' The pressed label is redrawn shifted down and right by enlargeSpaceHalf, which
                ' makes the key look pressed in.
                If Not _pressedButtonText Is Nothing AndAlso _pressedButtonText <> String.Empty Then
                    If textBrush Is Nothing Then
                        'UPGRADE_ISSUE: Konstruktor 'System.Drawing.SolidBrush.New' wurde nicht hinaufgestuft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                        textBrush = New SolidBrush(System.Drawing.SystemColors.ControlText)
                    End If

                    ' Command labels use the small font and toggle labels the Wingdings font;
                    ' other multi-character texts draw no label in the highlight.
                    If _pressedButtonText.Length > 1 Then
                        Select Case _pressedButtonText
                            Case "ESC", "OK", "CLR", "BS"

                                If fontSmall Is Nothing Then
                                    fontSmall = New Font(FontFamily.GenericSansSerif, 8.0F * myFactor, FontStyle.Regular)
                                End If
                                Dim textSize As SizeF
                                textSize = g2.MeasureString(_pressedButtonText, fontSmall)
                                g2.DrawString(_pressedButtonText, fontSmall, textBrush, _clickedButtonRect.Width / 2 - textSize.Width / 2 + enlargeSpaceHalf, _clickedButtonRect.Height / 2 - textSize.Height / 2 + enlargeSpaceHalf)

                            Case Table1, Table2, Table3
                                If fontSonder Is Nothing Then
                                    fontSonder = New Font("Wingdings", cShiftFontsize * myFactor, FontStyle.Regular)
                                End If
                                Dim textSize As SizeF

                                textSize = g.MeasureString(_pressedButtonText, fontSonder)
                                g2.DrawString(_pressedButtonText, fontSonder, textBrush, _clickedButtonRect.Width / 2 - textSize.Width / 2 + enlargeSpaceHalf, _clickedButtonRect.Height / 2 - textSize.Height / 2 + enlargeSpaceHalf)
                        End Select
                    Else
                        If fontBig Is Nothing Then
                            fontBig = New Font(FontFamily.GenericSansSerif, 12.0F * myFactor, FontStyle.Regular)
                        End If
                        Dim textSize As SizeF
                        textSize = g2.MeasureString(_pressedButtonText, fontBig)
                        g2.DrawString(_pressedButtonText, fontBig, textBrush, _clickedButtonRect.Width / 2 - textSize.Width / 2 + enlargeSpaceHalf, _clickedButtonRect.Height / 2 - textSize.Height / 2 + enlargeSpaceHalf)
                    End If
                End If

                ' The highlight bitmap is copied over the key at its form position; the cell
                ' rectangle already includes the two field rows.
                g.DrawImage(bmpPressed, _clickedButtonRect.X, _clickedButtonRect.Y)

                bmpPressed.Dispose()
                bmpPressed = Nothing

                ' The highlighted key gets its border drawn with False as the last argument,
                ' unlike the 1 used for keys at rest.
                Call Draw3DBorder(g, _clickedButtonRect.X, _clickedButtonRect.Y, _clickedButtonRect.Width, _clickedButtonRect.Height, False)
            End If

            ' The finished frame is copied to the screen in one call, so partial drawing never
            ' shows.
            e.Graphics.DrawImage(bmp, 0, 0)
        Catch ex As Exception
        Finally
            ' Only local objects are disposed; the cached keyboard images are fields and stay for
            ' later paints.
            If (bmp IsNot Nothing) Then
                bmp.Dispose()
                bmp = Nothing
            End If
            If (bmpTaste IsNot Nothing) Then
                bmpTaste.Dispose()
                bmpTaste = Nothing
            End If
            If (bmpTasteCLR IsNot Nothing) Then
                bmpTasteCLR.Dispose()
                bmpTasteCLR = Nothing
            End If
            If (bmpTasteOK IsNot Nothing) Then
                bmpTasteOK.Dispose()
                bmpTasteOK = Nothing
            End If
            If (bmpTasteUmschalt IsNot Nothing) Then
                bmpTasteUmschalt.Dispose()
                bmpTasteUmschalt = Nothing
            End If
            If (bmpTasteEsc IsNot Nothing) Then
                bmpTasteEsc.Dispose()
                bmpTasteEsc = Nothing
            End If
            If (g IsNot Nothing) Then
                g.Dispose()
                g = Nothing
            End If
            If (g2 IsNot Nothing) Then
                g2.Dispose()
                g2 = Nothing
            End If
            If (fontBig IsNot Nothing) Then
                fontBig.Dispose()
                fontBig = Nothing
            End If
            If (fontSmall IsNot Nothing) Then
                fontSmall.Dispose()
                fontSmall = Nothing
            End If
            If (fontSonder IsNot Nothing) Then
                fontSonder.Dispose()
                fontSonder = Nothing
            End If

            If (textBrush IsNot Nothing) Then
                textBrush.Dispose()
                textBrush = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs once a second while enabled: it raises the form and reapplies the topmost position at
    ''' its current location.
    ''' </summary>
    Private Sub TimerToFront_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerToFront.Tick
        Me.BringToFront()
        'UPGRADE_ISSUE: Aufruf der DLL-%1-Methode "%2" wurde in .NET nicht aktualisiert. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="670C5BBD-F852-44F0-A187-67BC37AB21B5"'
        Call ModAPIWrapper.SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), ModAPIWrapper.HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
    End Sub

    ''' <summary>
    ''' Polls the global close flag set elsewhere; when it is raised, both timers stop and the
    ''' dialog closes with Cancel.
    ''' </summary>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            TimerToFront.Enabled = False
            VonAussenSchliessenUeberwachung.Enabled = False
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Kopiert das Passwort in die Anzeige, baut Felder und Tasten (TastenErstellen) und hängt
    ''' Tastatur, Maus und die beiden Timer an.
    ''' </summary>
    Private Sub frmAlphaCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The password from the constructor becomes the initial text of the password box; Nothing
        ' is treated as an empty string.
        m_Text = If(m_Passwort, "")
        ' Base cell edge before scaling; TastenErstellen multiplies it by the factor and derives
        ' the whole layout from it, so it must be set before that call.
        TasteHeight = 30
        ' The toggle labels must be set before the first paint and before any key press, because
        ' OnPaint and exTasteGedrückt compare labels against them.
        Table1 = "FUNC1"
        Table2 = "FUNC2"
        Table3 = "FUNC3"
        cShiftFontsize = 8
        ' Builds the fields and sizes the form. This Load handler runs inside MyBase.OnLoad, so
        ' OnLoad can centre the window afterwards using the final size.
        TastenErstellen()
        ' Lets the form see key events before the focused field, so Enter and Escape work from
        ' either field.
        Me.KeyPreview = True
        ' Ein Klick auf die gezeichneten Tasten wählt das Formular nicht an (Mono setzte dabei den Fokus auf den Namen)
        Me.SetStyle(ControlStyles.Selectable, False)
        ' All input handlers are attached here rather than in the constructor, so they cannot fire
        ' before TastenErstellen has created the fields.
        AddHandler Me.KeyPress, AddressOf frmAlpha_KeyPress
        AddHandler Me.KeyUp, AddressOf frmAlpha_KeyUp
        AddHandler Me.MouseDown, AddressOf frmAlpha_MouseDown
        AddHandler Me.MouseUp, AddressOf frmAlpha_MouseUp
        AddHandler Me.Activated, AddressOf frmAlphaCode_Activated
        AddHandler Me.Paint, AddressOf frmAlphaCode_Paint
        ' Both timers are created here. Assigning them connects their Tick handlers through the
        ' Handles clauses, and OnLoad sets the close monitor's interval and enables it after this
        ' handler returns.
        VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer
        TimerToFront = New System.Windows.Forms.Timer
        ' The keep-on-top timer starts right away and raises the form every second until OnClosed
        ' or the close monitor stops it.
        TimerToFront.Interval = 1000
        TimerToFront.Enabled = True
    End Sub
End Class
