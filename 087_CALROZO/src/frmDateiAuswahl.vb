' Shows a list of recipe names, either the file names in a directory that match a search pattern
' or names handed in by the caller, and lets the user pick one by mouse, Enter, Space, Escape or a
' typed prefix search. The load handler saves the global RemoteBildSteuerungAus and forces it on,
' disables the status bar on fr's thread and sizes the window from the desktop globals. The
' closing handler undoes these steps, so the two always run as a pair. OK and ESC end the dialog
' through DialogResult, and only OK stores the chosen text for Dateiname. A 100 ms timer watches
' glbEingabeDialogeSchliessen so that other code can cancel the dialog, and ResizeMe lays out the
' controls again on every resize.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms


''' <summary> Darstellung und Auswahl einer in einem Suchverzeichnis (’Directory) befindlichen Datei
''' </summary>
Public Class frmDateiAuswahl

    ''' <summary>
    ''' Text of the selected list item, written only by OK; it stays Nothing after Cancel, Escape or
    ''' a close from outside.
    ''' </summary>
    Dim m_RezeptDatei As String
    ''' <summary>
    ''' Value of the global RemoteBildSteuerungAus captured at load and written back on closing.
    ''' </summary>
    Dim m_RemoteBildSteuerungAus As Boolean

    ''' <summary>
    ''' Requested top-left corner; Point.Empty puts the window at 0,0 unless the load sizing centres
    ''' it.
    ''' </summary>
    Dim m_Location As Point
    ''' <summary>
    ''' Font shared by the list and both buttons; ResizeMe disposes the previous one only after all
    ''' three controls use the new one.
    ''' </summary>
    Private m_ResizeFont As Font
    ''' <summary>
    ''' Polls glbEingabeDialogeSchliessen every 100 ms once load has enabled it.
    ''' </summary>
    Private WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer

    Public ReadOnly Property Dateiname() As String
        Get
            Return m_RezeptDatei
        End Get
    End Property

    ''' <summary> Suche nach Dateien (n‰mlich Rezepturen) im SearchDirectory, die dem Suffix entsprechen in der ‰uﬂeren Listbox (‘lbDateien’) </summary>
    Public Sub New(ByVal SearchDirectory As String, ByVal Suffix As String, ByVal Beschriftung As String, ByRef Location As Point, Optional ByVal Segment As Integer = 1)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        m_Location = Location

        Me.Text = Beschriftung

        Dim alleDateien() As String
        Dim eineDatei As String
        Try
            ' Suffix is the GetFiles search pattern, e.g. "*.rcp"; a missing directory throws, and
            ' the outer Catch leaves the list empty.
            alleDateien = IO.Directory.GetFiles(SearchDirectory, Suffix)
            ShellSortString(alleDateien, alleDateien.Length)

            For Each eineDatei In alleDateien
                Try
                    ' A pattern of exactly "*.mdb" adds nothing, so the list stays empty for it.
                    If Suffix = "*.mdb" Then
                    Else
                        ' Only the bare file name is listed, so Dateiname later returns a name
                        ' without the directory.
                        lbDateien.Items.Add(IO.Path.GetFileName(eineDatei))
                    End If
                Catch ex As Exception
                Finally
                End Try
            Next
        Catch ex As Exception
        Finally
        End Try

    End Sub

    ''' <summary> Auswahl ohne vorgegebene Position. </summary>
    Public Sub New(ByVal SearchDirectory As String, ByVal Suffix As String, ByVal Beschriftung As String)
        Me.New(SearchDirectory, Suffix, Beschriftung, Point.Empty)
    End Sub

    ''' <summary> Display all told names in the list box. </summary>
    Public Sub New(ByVal title As String, ByVal recipeNames() As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If Not title Is Nothing Then
            ' The caption is trimmed, and Nothing gives an empty caption.
            Me.Text = title.Trim
        Else
            Me.Text = String.Empty
        End If

        Try
            ' Names are added in the given order without sorting; Nothing or an empty array leaves
            ' the list empty.
            If (recipeNames IsNot Nothing) AndAlso (recipeNames.Length > 0) Then
                For i As Integer = 0 To recipeNames.Length - 1
                    lbDateien.Items.Add(recipeNames(i))
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub lbRezepte_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbDateien.SelectedIndexChanged

    End Sub

    Private Sub btnESC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnESC.Click
        ESC()
    End Sub
    Private Sub frmDateiAuswahl_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer1.Enabled = False
        VonAussenSchliessenUeberwachung.Enabled = False
        RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
        ' Invoke runs synchronously, so closing waits until the main window's thread has
        ' re-enabled the status bar.
        fr.Invoke(New MethodInvoker(Sub() StaTUSleisteEnable(True)))
    End Sub
    Private Sub frmDateiAuswahl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        ' Space and Enter confirm the selection, and Escape cancels.
        If KeyAscii = 32 Or KeyAscii = 13 Then
            OK()
        ElseIf KeyAscii = 27 Then
            ESC()
        End If

    End Sub
    Private Sub frmRezepte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Clears a close request left over from an earlier dialog; otherwise the watch timer would
        ' cancel this one on its first tick.
        glbEingabeDialogeSchliessen = False
        m_RemoteBildSteuerungAus = RemoteBildSteuerungAus
        ' The previous value was saved just above, and the closing handler restores it.
        RemoteBildSteuerungAus = True

        Me.Location = m_Location
        ' Ohne Position steht die Auswahl oben links, wo die Statusleiste liegt; die SQL-Rezepte
        ' zeigen sie in ihrem eigenen Thread, die Statusleiste gehört dem Thread des Hauptfensters.
        fr.Invoke(New MethodInvoker(Sub() StaTUSleisteEnable(False)))


        ' Hides the mouse pointer while MouseUnsichtbar is set.
        If MouseUnsichtbar Then
            Call ShowCursor(CShort(0))
        End If

        Dim W As Integer = 320
        Dim H As Integer = 240

        Dim DeskW As Integer = glb_DesktopW
        Dim DeskH As Integer = glb_DesktopH
        ' The base size is 320x240, and it becomes 640x480 when the desktop is more than 960
        ' pixels wide.
        If DeskW > (3 * W) Then
            W = 640
            H = 480
        End If

        ' The portrait branch always sets size and position. The landscape branch does so only
        ' when the factor differs from 1; otherwise the designer size and m_Location stand.
        If DeskH > DeskW Then
            If W > DeskW Then W = DeskW

            If glbDateiAuswahlFaktor <> 1 Then
                ' Each factor step beyond 1 adds 20 %: a factor of 3 gives 1.4, turning 640x480
                ' into 896x672 before clamping to the desktop.
                Dim fakt As Single = CSng(1 + (glbDateiAuswahlFaktor - 1) * 0.2)
                W = CInt(W * fakt)
                H = CInt(H * fakt)
            End If
            If W > glb_DesktopW Then W = glb_DesktopW
            If H > glb_DesktopH Then H = glb_DesktopH

            Me.Size = New System.Drawing.Size(W, H)

            ' Centres on the desktop: with DesktopX 0, width 1080 and form width 896, X = 0 +
            ' (1080 - 896) / 2 = 92.
            Me.Location = New System.Drawing.Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), glb_DesktopY + CInt((glb_DesktopH + (-Me.Height)) / 2))
            If Me.Location.X < 0 Or Me.Location.Y < 0 Then Me.Location = New Point(0, 0)

            lbDateien.Location = New System.Drawing.Point(0, 0)
            lbDateien.Height = CInt(H * 0.75)
            lbDateien.Width = W - 8
            btnESC.Location = New System.Drawing.Point(0, lbDateien.Height + 2)
            btnESC.Height = CInt(H * 0.25) - 30
            btnESC.Width = CInt(W / 2) - 8
            btnOK.Width = CInt(W / 2) - 8
            btnOK.Location = New System.Drawing.Point(CInt(W / 2), lbDateien.Height + 2)
            btnOK.Height = CInt((H * 0.25) - 30)

            ' Font size is 8 plus the factor, e.g. 11 pt at factor 3.
            lbDateien.Font = New Font(FontFamily.GenericSansSerif, 8 + glbDateiAuswahlFaktor, FontStyle.Regular)
            btnESC.Font = New Font(FontFamily.GenericSansSerif, 8 + glbDateiAuswahlFaktor, FontStyle.Regular)
            btnOK.Font = New Font(FontFamily.GenericSansSerif, 8 + glbDateiAuswahlFaktor, FontStyle.Regular)

            SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
        Else

            If glbDateiAuswahlFaktor <> 1 Then
                Dim fakt As Single = CSng(1 + (glbDateiAuswahlFaktor - 1) * 0.2)
                W = CInt(W * fakt)
                H = CInt(H * fakt)
                If W > glb_DesktopW Then W = glb_DesktopW
                If H > glb_DesktopH Then H = glb_DesktopH

                Me.Size = New System.Drawing.Size(W, H)

                Me.Location = New System.Drawing.Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), glb_DesktopY + CInt((glb_DesktopH + (-Me.Height)) / 2))
                If Me.Location.X < 0 Or Me.Location.Y < 0 Then Me.Location = New Point(0, 0)

                lbDateien.Location = New System.Drawing.Point(0, 0)
                lbDateien.Height = CInt(H * 0.75)
                lbDateien.Width = W - 8
                btnESC.Location = New System.Drawing.Point(0, lbDateien.Height + 2)
                btnESC.Height = CInt(H * 0.25) - 30
                btnESC.Width = CInt(W / 2) - 8
                btnOK.Width = CInt(W / 2) - 8
                btnOK.Location = New System.Drawing.Point(CInt(W / 2), lbDateien.Height + 2)
                btnOK.Height = CInt((H * 0.25) - 30)

                ' In landscape the fonts grow twice as fast: 12 + 2 × factor for the list and 8 +
                ' 2 × factor for the buttons.
                lbDateien.Font = New Font(FontFamily.GenericSansSerif, 12 + (glbDateiAuswahlFaktor * 2), FontStyle.Regular)
                btnESC.Font = New Font(FontFamily.GenericSansSerif, 8 + (glbDateiAuswahlFaktor * 2), FontStyle.Regular)
                btnOK.Font = New Font(FontFamily.GenericSansSerif, 8 + (glbDateiAuswahlFaktor * 2), FontStyle.Regular)

                SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            End If
        End If

        ' ResizeMe then sets the list and button fonts from the client height, replacing the fonts
        ' chosen above.
        ResizeMe()

        lbDateien.Focus()

        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    Private Sub frmRezepte_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick brings the dialog to the front and makes it topmost again, until OK or ESC
        ' disables Timer1.
        Me.BringToFront()
        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
    End Sub
    Private Sub ResizeMe()
        Dim W As Integer
        Dim H As Integer
        Dim FontGr As Integer
        Try
            W = Me.ClientSize.Width
            H = Me.ClientSize.Height
            ' The list takes the top 75 % of the client height, and the buttons share the width
            ' below it.
            lbDateien.Height = CInt(H * 0.75)
            lbDateien.Width = W - 8

            ' The font size steps with the client height: 450 gives 24, 650 gives 40, and anything
            ' above 800 gives 60.
            FontGr = 12
            If H > 240 Then FontGr = 16
            If H > 400 Then FontGr = 24
            If H > 500 Then FontGr = 30
            If H > 600 Then FontGr = 40
            If H > 700 Then FontGr = 50
            If H > 800 Then FontGr = 60

            Dim alteSchrift As Font = m_ResizeFont
            m_ResizeFont = New Font(FontFamily.GenericSansSerif, FontGr, FontStyle.Regular)
            lbDateien.Font = m_ResizeFont

            btnESC.Location = New System.Drawing.Point(0, lbDateien.Height + 2)
            btnESC.Height = CInt(H * 0.25)
            btnESC.Width = CInt(W / 2) - 8
            btnOK.Width = CInt(W / 2) - 8
            btnOK.Location = New System.Drawing.Point(CInt(W / 2), lbDateien.Height + 2)
            btnOK.Height = CInt(H * 0.25)

            btnOK.Font = m_ResizeFont
            btnESC.Font = m_ResizeFont
            ' The old font is disposed only after the controls have switched, so none of them is
            ' left holding a disposed font.
            If alteSchrift IsNot Nothing Then alteSchrift.Dispose()
        Catch ex As Exception
        Finally
        End Try
    End Sub
    Private Sub frmDateiAuswahl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeMe()
    End Sub
    Private Sub OK()
        ' With nothing selected the dialog ends as Cancel, and Dateiname keeps its previous value.
        If lbDateien.SelectedIndex = -1 Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        m_RezeptDatei = CType(lbDateien.SelectedItem, String)
        ' Drops the topmost state before the dialog ends, so other windows can come forward again.
        Call SetActiveWindowPos(GetHwnd(Me), HWND_NOTOPMOST, Me.Left, Me.Top, 0, 0, 67)
        Timer1.Enabled = False
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ESC()

        Call SetActiveWindowPos(GetHwnd(Me), HWND_NOTOPMOST, Me.Left, Me.Top, 0, 0, 67)
        Timer1.Enabled = False
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OK()
    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            ' The timer stops itself first, so a later tick cannot run the close a second time.
            VonAussenSchliessenUeberwachung.Enabled = False
            Call SetActiveWindowPos(GetHwnd(Me), HWND_NOTOPMOST, Me.Left, Me.Top, 0, 0, 67)
            Timer1.Enabled = False
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Type-ahead text collected from key presses on the list. Only Backspace shortens it, and
    ''' nothing clears it while the dialog is open.
    ''' </summary>
    Dim ks As String = ""
    Private Sub lbDateien_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lbDateien.KeyPress
        Dim KeyAscii As Integer

        Select Case e.KeyChar
            Case Chr(8)
                If ks.Length > 0 Then
                    ks = Strings.Left(ks, ks.Length - 1)
                End If
            Case Chr(13)
                OK()
                Exit Sub
            Case Chr(27)
                ESC()
                Exit Sub
            Case Else

                KeyAscii = Asc(e.KeyChar)
                ' Codes above 29 are appended, so space and printable characters extend the search
                ' while lower control codes are ignored.
                If KeyAscii > 29 Then
                    ks = ks & (e.KeyChar)
                End If
        End Select

        ' Enter and Escape have already left, so only search keys reach this point.
        e.Handled = True

        If ks.Length > 0 Then
            ' Searches again after every change; when Backspace empties ks, the current selection
            ' is left as it is.
            SucheListe(ks)
        End If

    End Sub
    Public Sub SucheListe(ByVal SuchString As String)
        Dim found As Integer

        If SuchString.Length > 0 Then
            found = -1
            ' The selection is cleared before the scan, so with no match nothing stays selected
            ' and a following OK ends as Cancel.
            If lbDateien.Items.Count > 0 Then lbDateien.SelectedIndex = 0
            lbDateien.SelectedItem = Nothing
            For i As Integer = 0 To lbDateien.Items.Count - 1
                ' Case-insensitive prefix match where the first hit wins: "re" selects the first
                ' entry starting with "Re", "RE" or "re".
                If lbDateien.Items(i).ToString.ToLower.StartsWith(SuchString.ToLower) Then
                    lbDateien.SelectedIndex = i
                    Exit For
                End If
            Next

        End If
    End Sub
    Private Sub lbDateien_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbDateien.KeyDown
        ' Every key-down on the list is marked handled; typed characters still reach
        ' lbDateien_KeyPress, which drives the search.
        e.Handled = True
    End Sub

    Private Sub lbDateien_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbDateien.KeyUp
        e.Handled = True
    End Sub
End Class
