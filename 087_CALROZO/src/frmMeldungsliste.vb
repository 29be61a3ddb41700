' Shows a window listing either active or temporary messages in a five-column list view, with an
' optional text filter. A click on a row is not taken from item events; Timer1 polls the mouse
' buttons and works out the clicked column from the cursor's X position. Depending on the column
' it opens a help file, prepares a picture change, changes the sort order or acknowledges the
' message. FülleListe rebuilds the whole list from a DataView supplied by MeldeSystem after every
' mode, sort, filter or data change. OnLoad sizes the form and reads column widths and settings
' from AlarmsConfig.txt, which SaveKonfig rewrites on closing, while Timer2 keeps the window on
' top, refreshes it and closes it when no messages remain.
Imports CALROZO.[Global]
Imports CALROZO.ModAPIWrapper
Imports CALROZO.ModGlobal
Public Class frmMeldungsliste
    ''' <summary>
    ''' Four 32x32 state icons; the order they are added in is the ImageIndex that FülleListe
    ''' assigns from the Quittiert value 0 to 3.
    ''' </summary>
    Private MyImageList As ImageList
    ''' <summary>
    ''' Latch that makes Timer1 skip further ticks. It is left set only when the help column was
    ''' handled, because that branch exits early. It stays set until SelectedIndexChanged clears it;
    ''' every other handled click resets it at the end of the tick.
    ''' </summary>
    Private VerriegeltClick As Boolean
    ''' <summary>
    ''' True while the list shows temporary messages (HoleTempMeldungsliste). In that mode clicks
    ''' change the sort order instead of acknowledging, and header clicks use sort codes 2/3 instead
    ''' of 0/1.
    ''' </summary>
    Private TempModus As Boolean = False
    ''' <summary>
    ''' Sort code handed to MeldeSystem when fetching the list. This form uses 0/1 (column 1 header,
    ''' normal mode), 2/3 (column 1 header, temporary mode) and 0/4 (row click in temporary mode).
    ''' ModusUmschalten resets it to 0.
    ''' </summary>
    Private SortOrder As Integer = 0
    ''' <summary>
    ''' Becomes True only when OnLoad reaches its end without an exception.
    ''' </summary>
    Private p_ReadyLoaded As Boolean
    ''' <summary>
    ''' Case-insensitive substring filter on the message text; an empty string shows every row. It
    ''' is edited through the column 3 header and kept across refills.
    ''' </summary>
    Private p_Filter As String = ""
    ''' <summary>
    ''' -1 means no stored size. A positive FONTSIZE value from AlarmsConfig.txt overrides every
    ''' height-based font size, and SaveKonfig writes the current value back, -1 included.
    ''' </summary>
    Private privFontSize As Integer = -1
    ''' <summary>
    ''' Read from the TOPMOST line of AlarmsConfig.txt and written back unchanged by SaveKonfig.
    ''' </summary>
    Private TOPMOSTFlag As Boolean = False

    Public Sub New()
        MyBase.New()

        ' Any failure during setup is swallowed so the form is still created, possibly without
        ' icons.
        Try
            InitializeComponent()
            ' Global visibility flags; the Closing handler sets them back.
            MeldelisteSichtbar = True
            StatusleisteOnTop = False


            ' Image order matters: index 0 is also the icon Timer1 assigns when a row is
            ' acknowledged.
            MyImageList = New ImageList
            MyImageList.ImageSize = New Size(32, 32)
            MyImageList.Images.Add(GetImageFromResource("SYSTEM_danger_1_0.PNG"))
            MyImageList.Images.Add(GetImageFromResource("SYSTEM_danger_1_1.PNG"))
            MyImageList.Images.Add(GetImageFromResource("SYSTEM_danger_4_0.PNG"))
            MyImageList.Images.Add(GetImageFromResource("SYSTEM_danger_5_0.PNG"))
            lvMeldungen.SmallImageList = MyImageList
            Me.WindowState = FormWindowState.Maximized
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Timer1 is stopped first so no polling tick runs against the closing form.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer1.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Click handling by polling. While a mouse button is held and a row is selected, the cursor X
    ''' is compared with the cumulative column widths to find the column. Columns 0 to 2 mark the
    ''' row for acknowledgement, column 3 opens help, and column 4 jumps to a picture. In temporary
    ''' mode the sort order is toggled instead of acknowledging.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Zero means no mouse button is down at this moment, so nothing is handled between
            ' presses.
            If Control.MouseButtons = 0 Then Exit Sub
            If lvMeldungen.SelectedIndices.Count = 0 Then
                Exit Sub
            End If
            If VerriegeltClick Then
                Exit Sub
            End If

            Dim Start As Integer
            Dim Pos As Integer
            Dim Selected As Boolean
            ' Pos is measured from the form's outer left edge in screen coordinates. With widths
            ' 150, 40, 560, 20, 15, a Pos of 100 falls in column 0, 170 in column 1 and 755 in
            ' column 3.
            Pos = Control.MousePosition.X - Me.Left
            ' Start starts at 0, so after this it is the right edge of column 0.
            Start += lvMeldungen.Columns(0).Width
            If Pos <= Start Then
                VerriegeltClick = True
                Selected = True
            End If

            ' At the exact boundary pixel both this and the previous test can match; both only
            ' mark the row, so the overlap has no visible effect.
            If (Pos >= Start) And (Pos < Start + lvMeldungen.Columns(1).Width) Then
                VerriegeltClick = True
                Selected = True
            End If

            Start += lvMeldungen.Columns(1).Width
            If (Pos >= Start) And (Pos <= Start + lvMeldungen.Columns(2).Width) Then
                VerriegeltClick = True
                Selected = True
            End If

            Start += lvMeldungen.Columns(2).Width
            ' Help column: FülleListe shows "?" here when any MSGnnnn help file existed for the
            ' row.
            If (Pos >= Start) And (Pos <= Start + lvMeldungen.Columns(3).Width) Then
                VerriegeltClick = True

                Dim subItem As CListViewItem = CType(Me.lvMeldungen.Items(lvMeldungen.SelectedIndices(0)), CListViewItem)
                Dim NewInfo As String = subItem.SubItems(3).Text
                ' The NR cell text is converted implicitly to Integer; non-numeric text throws
                ' into the outer Catch.
                Dim Bitindex As Integer = subItem.SubItems(1).Text
                If NewInfo = "?" Then
                    Dim xx As String = m_ProjectFolder
                    ' Help files live in the project folder and are named MSG plus a four-digit
                    ' number; for example, Bitindex 7 gives MSG0007.PDF.
                    Dim FileNamePDF As String = xx & "MSG" & Format(Bitindex, "0000") & ".PDF"
                    Dim FileNameHTM As String = xx & "MSG" & Format(Bitindex, "0000") & ".HTM"
                    Dim FileNameHTML As String = xx & "MSG" & Format(Bitindex, "0000") & ".HTML"
                    Dim FileNameTXT As String = xx & "MSG" & Format(Bitindex, "0000") & ".TXT"


                    ' Lookup priority is PDF first, then HTM/HTML, then TXT; only the first kind
                    ' found is opened.
                    If System.IO.File.Exists(FileNamePDF) Then
                        Try
                            ' A PDF is started as a document through the shell, so whatever viewer
                            ' is registered for the extension opens it.
                            Dim pr As New Process
                            pr.StartInfo.FileName = FileNamePDF
                            pr.StartInfo.Arguments = ""
                            pr.Start()
                            Dim xHandle As IntPtr
                            xHandle = pr.MainWindowHandle
                            SetActiveWindow(xHandle.ToInt32)
                            SetForegroundWindow(xHandle)
                            ShowWindow(xHandle, 1)
                        Catch ex As System.Exception
                            ' A start failure is only logged and the tick then exits normally.
                            DebugMeldung("Error calling " & FileNamePDF, 0)
                        End Try
                    Else
                        If System.IO.File.Exists(FileNameHTM) Or System.IO.File.Exists(FileNameHTML) Then
                            Dim MyForm As New frmMeldeSystemHilfe
                            MyForm.Text = subItem.SubItems(2).Text


                            If System.IO.File.Exists(FileNameHTM) Then
                                MyForm.WebBrowser1.Url = New Uri(FileNameHTM)
                            End If
                            ' When both HTM and HTML exist, the .HTML file wins because it is
                            ' assigned last.
                            If System.IO.File.Exists(FileNameHTML) Then
                                MyForm.WebBrowser1.Url = New Uri(FileNameHTML)
                            End If
                            ' Timer2 is paused while this form is sent back and the help form is
                            ' shown, so its periodic BringToFront does not interrupt the opening;
                            ' it is re-enabled afterwards.
                            Timer2.Enabled = False
                            Me.SendToBack()
                            MyForm.WebBrowser1.Visible = True
                            MyForm.TextBox1.Visible = False
                            ' The help window is 800x600 when the primary screen is at least 800
                            ' pixels wide, otherwise 320x220, and is placed 20 pixels from the
                            ' top.
                            If Screen.PrimaryScreen.Bounds.Width >= 800 Then
                                MyForm.Width = 800
                                MyForm.Height = 600
                            Else
                                MyForm.Width = 320
                                MyForm.Height = 220
                            End If
                            MyForm.Top = 20
                            MyForm.WebBrowser1.Width = MyForm.Width
                            MyForm.WebBrowser1.Height = MyForm.Height
                            MyForm.Show()
                            MyForm.ShowMeOnTop()
                            Timer2.Enabled = True
                            Me.BringToFront()
                        Else
                            If System.IO.File.Exists(FileNameTXT) Then

                                Dim MyForm As New frmMeldeSystemHilfe
                                MyForm.Text = subItem.SubItems(2).Text
                                ' The text file is read whole as bytes and decoded with
                                ' Encoding.Default, the system's ANSI code page. For an empty
                                ' file, Länge is 0 and the array is declared with upper bound -1,
                                ' so it is empty.
                                Dim FileStream As New System.IO.FileStream(FileNameTXT, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                                Dim Länge As Integer = FileStream.Length
                                Dim myarr(Länge - 1) As Byte
                                FileStream.Read(myarr, 0, Länge)
                                FileStream.Close()
                                Dim str As String = System.Text.Encoding.Default.GetString(myarr, 0, Länge)
                                MyForm.TextBox1.Text = str
                                MyForm.WebBrowser1.Visible = False
                                MyForm.TextBox1.Visible = True
                                If Screen.PrimaryScreen.Bounds.Width >= 800 Then
                                    MyForm.Width = 800
                                    MyForm.Height = 600
                                Else
                                    MyForm.Width = 320
                                    MyForm.Height = 220
                                End If
                                MyForm.Top = 20
                                MyForm.TextBox1.Left = 0
                                MyForm.TextBox1.Top = 0
                                MyForm.TextBox1.Width = MyForm.Width
                                MyForm.TextBox1.Height = MyForm.Height
                                Timer2.Enabled = False
                                Me.SendToBack()
                                MyForm.Show()
                                MyForm.ShowMeOnTop()
                                Timer2.Enabled = True
                                Me.BringToFront()

                            Else

                            End If
                        End If
                    End If
                Else
                    'Keine Hilfe Vorhanden
                End If

                ' Leaving here skips acknowledgement, so a help click never acknowledges the
                ' message, and VerriegeltClick stays set until the selection changes.
                Exit Sub
            End If

            Start += lvMeldungen.Columns(3).Width
            ' Picture column: FülleListe shows "»" here when the message text carries a picture
            ' command.
            If (Pos >= Start) And (Pos <= Start + lvMeldungen.Columns(4).Width) Then
                Dim BitListIndex As Integer = -1
                Dim subItem As CListViewItem = CType(Me.lvMeldungen.Items(lvMeldungen.SelectedIndices(0)), CListViewItem)

                Try
                    ' An unparsable NR leaves BitListIndex at -1, which skips the jump.
                    BitListIndex = subItem.SubItems(1).Text
                Catch ex As System.Exception

                End Try

                If BitListIndex > -1 Then

                    ' Converts the displayed number to a zero-based index, except that 0 stays 0;
                    ' for example, NR 5 becomes 4, and NR 1 and NR 0 both become 0.
                    If BitListIndex > 0 Then
                        BitListIndex = BitListIndex - 1
                    End If

                    Dim Meldung As String = ""
                    Dim Meldungtext As String


                    ' Without hash mode the text table holds three consecutive entries per bit,
                    ' selected by the current language. For example, index 4 with language 2 reads
                    ' entry 14. The code expects Meldung to come back holding the command attached
                    ' to the text.
                    If GlbMeldesystemHashmode Then
                        Meldungtext = GetMeldetext(BitListIndex, 0, True, Meldung)
                    Else
                        Meldungtext = GetMeldetext((BitListIndex * 3) + Projekt.AktuelleSprache, 0, True, Meldung)
                    End If
                    If Meldung.Length > 0 Then
                        ' Only commands containing "Picture " are handled. That marker and an
                        ' optional "BiB" marker are removed, and the latter only sets MitBaB.
                        If InStr(1, Meldung, "Picture ") Then
                            Meldung = Meldung.Replace("Picture ", "")
                            Dim MitBaB As Boolean = False
                            Dim BildIndex As Integer = -1
                            If InStr(1, Meldung, "BiB") Then
                                Meldung = Meldung.Replace("BiB", "")
                                MitBaB = True
                            End If

                            Dim Separator As String = "|"
                            Dim Tag As String = "Ì"
                            ' After the markers are removed, the first "|" field is the picture
                            ' index. Each later field is a three-character prefix (the Tag
                            ' character plus two letters) followed by its value. For example,
                            ' "12|" + Tag + "GR3" gives BildIndex 12 and toten 3.
                            Dim Myresult() As String = Split(Meldung, Separator)
                            Dim Anzahl As Integer
                            Dim i As Integer
                            Dim BildParam As String
                            Dim totalTonzeit As Integer
                            Dim toten As Integer
                            Dim BildID As String
                            Dim BereichsGruppe As String
                            Dim Hauptsystem As String
                            Try
                                If Myresult.Length > 0 Then
                                    ' If the first field is not numeric, BildIndex stays -1 and no
                                    ' picture change happens. A bad later field only stops parsing
                                    ' and keeps the values parsed before it.
                                    BildIndex = CInt(Myresult(0))
                                    For i = 1 To Myresult.Length - 1
                                        BildParam = Myresult(i)
                                        If Strings.Left(BildParam, 3) = Tag & "GR" Then
                                            toten = CInt(Strings.Right(BildParam, BildParam.Length - 3))
                                        End If
                                        If Strings.Left(BildParam, 3) = Tag & "PV" Then
                                            totalTonzeit = CInt(Strings.Right(BildParam, BildParam.Length - 3))
                                        End If
                                        If Strings.Left(BildParam, 3) = Tag & "AR" Then
                                            Anzahl = CInt(Strings.Right(BildParam, BildParam.Length - 3))
                                        End If
                                        If Strings.Left(BildParam, 3) = Tag & "_1" Then
                                            BildID = Strings.Right(BildParam, BildParam.Length - 3)
                                        End If
                                        If Strings.Left(BildParam, 3) = Tag & "_2" Then
                                            BereichsGruppe = Strings.Right(BildParam, BildParam.Length - 3)
                                        End If
                                        If Strings.Left(BildParam, 3) = Tag & "_3" Then
                                            Hauptsystem = Strings.Right(BildParam, BildParam.Length - 3)
                                        End If
                                    Next
                                Else
                                    BildIndex = CInt(Meldung)
                                End If
                            Catch ex As System.Exception

                            End Try
                            If BildIndex > -1 Then
                                ' Parameters not present in the command are passed as 0 or
                                ' Nothing.
                                fr.BildWechselVorbereiten(BildIndex, MitBaB, toten, totalTonzeit, Anzahl, BildID, BereichsGruppe, Hauptsystem)
                            End If
                        End If
                    End If
                End If
            End If

            ' In temporary mode, any click that reaches here toggles between sort codes 0 and 4
            ' and refills the list; nothing is acknowledged.
            If TempModus Then
                Selected = False
                If SortOrder = 0 Then
                    SortOrder = 4
                Else
                    SortOrder = 0
                End If

                FülleListe(TempModus, p_Filter)
                VerriegeltClick = False
                Exit Sub
            End If

            If Selected Then
                Dim subItem As CListViewItem = CType(Me.lvMeldungen.Items(lvMeldungen.SelectedIndices(0)), CListViewItem)

                ' The icon is set before the acknowledgement check. The following refill rebuilds
                ' all icons from the Quittiert column anyway.
                subItem.ImageIndex = 0
                ' Already acknowledged messages are left alone. Otherwise the row's Tag is handed
                ' to MeldeSystem and the list is rebuilt to show the new state.
                If MeldeSystem.IstQuittiert(subItem.Tag) Then
                Else
                    If TempModus = False Then
                        MeldeSystem.QuittiereMeldung(subItem.Tag, True)
                        FülleListe(False, p_Filter)
                    End If
                End If
            Else
            End If

            ' Releases the latch so the next press can be handled, even while the same row stays
            ' selected.
            VerriegeltClick = False
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Later thresholds override earlier ones, so the result follows the last limit passed: 200
    ''' gives 10, 500 gives 14, 900 gives 22. glbMeldeListeFontSize then acts as a minimum (200 with
    ''' a global 12 gives 12). A positive privFontSize replaces the result entirely, even when it is
    ''' smaller.
    ''' </summary>
    Private Function GetFontSizeFromHeight(ByVal Höhe As Integer) As Integer
        GetFontSizeFromHeight = 12
        If Höhe <= 150 Then
            GetFontSizeFromHeight = 8
        End If
        If Höhe > 150 Then
            GetFontSizeFromHeight = 10
        End If
        If Höhe > 250 Then
            GetFontSizeFromHeight = 12
        End If
        If Höhe > 400 Then
            GetFontSizeFromHeight = 14
        End If
        If Höhe > 640 Then
            GetFontSizeFromHeight = 18
        End If
        If Höhe > 800 Then
            GetFontSizeFromHeight = 22
        End If
        If glbMeldeListeFontSize > GetFontSizeFromHeight Then
            GetFontSizeFromHeight = glbMeldeListeFontSize
        End If
        If privFontSize > 0 Then
            GetFontSizeFromHeight = privFontSize
        End If
    End Function
    ''' <summary>
    ''' Returns 16 for heights up to 400 and 32 above that; for example, 400 gives 16 and 401 gives
    ''' 32.
    ''' </summary>
    Private Function GetImageSizeFromHeight(ByVal Höhe As Integer) As Integer
        GetImageSizeFromHeight = 16
        If Höhe <= 240 Then
            GetImageSizeFromHeight = 16
        End If
        If Höhe > 400 Then
            GetImageSizeFromHeight = 32
        End If
        If Höhe >= 640 Then
            GetImageSizeFromHeight = 32
        End If
        If Höhe > 800 Then
            GetImageSizeFromHeight = 32
        End If
    End Function

    ''' <summary>
    ''' Clears and refills the list. Modus True reads temporary messages, False reads current ones,
    ''' both in SortOrder. Header captions are reset on every call. Rows whose text does not contain
    ''' Filter are left out.
    ''' </summary>
    Private Sub FülleListe(Optional ByVal Modus As Boolean = False, Optional ByVal Filter As String = "")
        Try
            Dim Font As Integer
            Font = GetFontSizeFromHeight(Me.ClientSize.Height)
            Dim MeldeDataView As DataView
            Dim x As String = m_ProjectFolder
            lvMeldungen.Columns(1).Text = "NR"
            lvMeldungen.Columns(2).Text = sLocale(19) & Space(20) & "[X]"
            lvMeldungen.Columns(3).Text = "?"
            ' sLocale(33) is used only when the array reaches that index and the entry is not
            ' blank; otherwise the picture column header is "»".
            If UBound(sLocale) >= 33 Then
                If Trim(sLocale(33)) <> "" Then
                    lvMeldungen.Columns(4).Text = sLocale(33)
                Else
                    lvMeldungen.Columns(4).Text = "»"
                End If
            Else
                lvMeldungen.Columns(4).Text = "»"
            End If
            lvMeldungen.Items.Clear()
            If Not Modus Then
                lvMeldungen.Columns(0).Text = sLocale(18)
                ' MeldeDataView is passed without a value; the MeldeSystem call is expected to
                ' supply the view that the loop below reads.
                MeldeSystem.HoleMeldungsliste(MeldeDataView, SortOrder)
            Else
                lvMeldungen.Columns(0).Text = sLocale(16)
                MeldeSystem.HoleTempMeldungsliste(MeldeDataView, SortOrder)
            End If

            Dim drv As DataRowView
            Dim HatHilfe As Integer
            Dim BitIndex As Integer
            Dim NewText As String = ""
            Dim Meldung As String

            Dim HatHilfeText As String
            For Each drv In MeldeDataView
                HatHilfe = 0

                ' The bit value is zero-based, while help file numbers are one-based; bit 6 looks
                ' for MSG0007.*.
                BitIndex = CInt(drv("bit"))
                Dim FileNamePDF As String = x & "MSG" & Format(BitIndex + 1, "0000") & ".PDF"
                Dim FileNameHTM As String = x & "MSG" & Format(BitIndex + 1, "0000") & ".HTM"
                Dim FileNameHTML As String = x & "MSG" & Format(BitIndex + 1, "0000") & ".HTML"
                Dim FileNameTXT As String = x & "MSG" & Format(BitIndex + 1, "0000") & ".TXT"
                ' Later checks overwrite earlier ones, so HatHilfe ends as the last existing kind
                ' (TXT over HTM/HTML over PDF). Only zero versus non-zero matters for the "?" or
                ' "-" marker.
                If System.IO.File.Exists(FileNamePDF) Then
                    HatHilfe = 1
                End If
                If System.IO.File.Exists(FileNameHTM) Then
                    HatHilfe = 2
                End If
                If System.IO.File.Exists(FileNameHTML) Then
                    HatHilfe = 2
                End If
                If System.IO.File.Exists(FileNameTXT) Then
                    HatHilfe = 3
                End If
                If HatHilfe = 0 Then
                    HatHilfeText = "-"
                Else
                    HatHilfeText = "?"
                End If

                Meldung = ""
                Dim Bild As String = ""
                NewText = ""
                ' Temporary rows display their stored Eintrag text. GetMeldetext is called with
                ' the raw bit index, whatever the hash mode, only to obtain the picture command.
                If Modus Then
                    NewText = CStr(drv("Eintrag"))
                    GetMeldetext(BitIndex, 0, True, Meldung)
                Else
                    If GlbMeldesystemHashmode Then
                        NewText = GetMeldetext(BitIndex, 0, True, Meldung)
                    Else

                        NewText = GetMeldetext((BitIndex * 3) + Projekt.AktuelleSprache, 0, True, Meldung)
                    End If
                End If
                If Meldung.Length > 0 Then
                    Bild = "»"
                Else
                    Bild = ""
                End If

                Dim Zeigen As Boolean
                Zeigen = True
                ' VB string comparison treats Nothing and "" as equal, so rows with empty text are
                ' skipped as well as rows with no text.
                If NewText <> Nothing Then
                    If Not Filter Is Nothing Then
                        If Filter.Trim.Length > 0 Then
                            ' InStr returns 0 when the lower-cased filter is not found in the
                            ' lower-cased text.
                            If (InStr(1, NewText.ToLower, Filter.ToLower) = 0) Then
                                Zeigen = False
                            End If
                        End If
                    End If
                    If Zeigen Then
                        Dim myitem As CListViewItem = CType(lvMeldungen.Items.Add(New CListViewItem(NewText, CDate(drv("Zeitpunkt")), BitIndex, HatHilfeText, Bild)), CListViewItem)

                        Dim z As Integer = 0
                        ' Up to sixteen colour ranges from the project. A range with MeldeBisZeile
                        ' 0 is ignored, and bounds are compared with the one-based number BitIndex
                        ' + 1. For example, range 10 to 20 colours bits 9 to 19, and the first
                        ' matching range wins.
                        For z = 0 To 15
                            If Projekt.MeldeBisZeile(z) <> 0 Then
                                If (BitIndex + 1 >= Projekt.MeldeVonZeile(z)) AndAlso (BitIndex + 1 <= Projekt.MeldeBisZeile(z)) Then
                                    myitem.BackColor = Projekt.MeldeHGFarbe(z)
                                    myitem.ForeColor = Projekt.MeldeVGFarbe(z)
                                    Exit For
                                End If
                            End If
                        Next
                        ' Quittiert values 0 to 3 select the matching state icon; any other value
                        ' keeps the item's default image.
                        Select Case CInt(drv("Quittiert"))
                            Case 0
                                myitem.ImageIndex = 0
                            Case 1
                                myitem.ImageIndex = 1
                            Case 2
                                myitem.ImageIndex = 2
                            Case 3
                                myitem.ImageIndex = 3
                        End Select
                        Dim font2 As Single
                        font2 = glbMeldeListeFontSize

                        Dim SchriftArt As String
                        ' The font family comes from the current language's RemoteZusatz entry
                        ' when it is not blank, else Tahoma. The size is the height-based Font
                        ' computed at the top.
                        If Projekt.RemoteZusatz(Projekt.AktuelleSprache).Trim <> "" Then
                            SchriftArt = Projekt.RemoteZusatz(Projekt.AktuelleSprache)
                        Else
                            SchriftArt = "Tahoma"
                        End If
                        Dim F As Font = New Font(SchriftArt, Font, FontStyle.Bold) 'Raster350

                        ' The font is applied to the whole list view, once for every shown row.
                        myitem.ListView.Font = F
                    End If
                End If
            Next
            MeldeDataView = Nothing
            Me.BringToFront()
        Catch ex As System.Exception

        End Try

    End Sub
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            Dim hh, ww As Integer
            hh = glb_DesktopH
            ww = glb_DesktopW

            Dim W, H As Integer
            W = glb_DesktopW
            H = glb_DesktopH
            ' Caps the form at 800x640 on larger desktops and shrinks it to the desktop size when
            ' the desktop is 320 pixels or smaller in a dimension.
            If H >= 640 Then Me.Height = 640
            If W >= 800 Then Me.Width = 800
            If W <= 320 Then Me.Width = W
            If H <= 320 Then Me.Height = H

            'Zuerst Dynamische Anpassung Prüfen.

            Dim Font As Integer
            ' Computed after the size caps, so it follows the adjusted client height.
            Font = GetFontSizeFromHeight(Me.ClientSize.Height)

            Dim Querformat As Boolean
            ' True when the desktop is taller than it is wide.
            Querformat = H > W

            Dim hh_ As Double
            Dim ww_ As Double

            ' Ratio of the global desktop size to the primary screen. If scaling the form by it
            ' would exceed 640x480, the ratio is recomputed against those limits.
            hh_ = hh / Screen.PrimaryScreen.Bounds.Height 'Raster350 Basisfaktor

            ww_ = ww / Screen.PrimaryScreen.Bounds.Width 'Raster350 Basisfaktor

            If Me.Width * ww_ > 640 Then ww_ = ww / 640
            If Me.Height * hh_ > 480 Then hh_ = hh / 480


            Dim Spalte As ColumnHeader
            For Each Spalte In lvMeldungen.Columns
                ' The factor is rounded to a whole number first (1.4 gives 1, 1.6 gives 2). The
                ' fixed widths set further down then replace the widths of columns 0 to 4.
                Spalte.Width = Spalte.Width * Convert.ToInt32(ww_)
            Next

            ' Saved widths for columns 0 to 4. A value of 0 keeps the computed width.
            Dim X(4) As Integer
            Try
                ' Reading stops at the first blank line or at end of file, since ReadLine then
                ' returns Nothing and Nothing compares equal to "". XPOS and YPOS lines match no
                ' key and are skipped.
                If System.IO.File.Exists(m_ProjectFolder & "AlarmsConfig.txt") = True Then
                    Dim DataFile As New System.IO.StreamReader(m_ProjectFolder & "AlarmsConfig.txt", System.Text.Encoding.Default)
                    Dim Dateizeile As String
                    Dateizeile = " "
                    Dim Pos As Integer
                    Do While Dateizeile <> ""
                        Dateizeile = DataFile.ReadLine
                        If Trim(Dateizeile) <> "" Then
                            ' The key may appear anywhere in the line, but the value is taken as
                            ' everything after the key's length. So "C2:250" gives 250 only when
                            ' the key starts the line.
                            Pos = InStr(1, Dateizeile, "C0:")
                            If Pos > 0 Then
                                X(0) = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 3))
                            Else
                                Pos = InStr(1, Dateizeile, "C1:")
                                If Pos > 0 Then
                                    X(1) = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 3))
                                Else
                                    Pos = InStr(1, Dateizeile, "C2:")
                                    If Pos > 0 Then
                                        X(2) = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 3))
                                    Else
                                        Pos = InStr(1, Dateizeile, "C3:")
                                        If Pos > 0 Then
                                            X(3) = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 3))
                                        Else
                                            Pos = InStr(1, Dateizeile, "C4:")
                                            If Pos > 0 Then
                                                X(4) = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 3))
                                            Else
                                                Pos = InStr(1, Dateizeile, "WIDTH:")
                                                If Pos > 0 Then
                                                    Me.Width = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 6))
                                                Else
                                                    Pos = InStr(1, Dateizeile, "HEIGHT:")
                                                    If Pos > 0 Then
                                                        Me.Height = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 7))
                                                    Else
                                                        Pos = InStr(1, Dateizeile, "FONTSIZE:")
                                                        If Pos > 0 Then
                                                            privFontSize = CInt(Strings.Right(Dateizeile, Dateizeile.Length - 9))
                                                        Else
                                                            Pos = InStr(1, Dateizeile, "TOPMOST:")
                                                            If Pos > 0 Then
                                                                ' SaveKonfig writes True or False through
                                                                ' Boolean.ToString, which CBool parses back.
                                                                TOPMOSTFlag = CBool(Strings.Right(Dateizeile, Dateizeile.Length - 8))
                                                            Else
                                                            End If
                                                        End If '' Ende FONTSIZE
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                        End If


                    Loop
                    DataFile.Close()
                End If
            Catch ex As System.Exception
                ' Any read or parse error ends reading; values already parsed stay in effect.
                Dim xyz As String = ""
                xyz = ex.ToString()
                xyz = xyz
            End Try
            If privFontSize > 0 Then Font = privFontSize
            ' Three layouts for columns 0 and 1: tall and narrower than 320, at most 320 wide, and
            ' larger desktops.
            If Querformat And (W < 320) Then
                lvMeldungen.Font = New System.Drawing.Font(Me.Font.Name, Font, FontStyle.Bold) 'Raster350
                lvMeldungen.Columns(0).Width = 90
                lvMeldungen.Columns(1).Width = 10
            Else
                If W <= 320 Then
                    lvMeldungen.Font = New System.Drawing.Font(Me.Font.Name, Font, FontStyle.Bold) 'Raster350
                    lvMeldungen.Columns(0).Width = 100
                    ' The NR column is widened when remote collective acknowledgement has bits
                    ' configured.
                    If Projekt.MeldeFernSammelquittierung_PV.BitAnzahl > 0 Then
                        lvMeldungen.Columns(1).Width = 30
                    Else
                        lvMeldungen.Columns(1).Width = 20
                    End If
                Else
                    lvMeldungen.Font = New System.Drawing.Font(Me.Font.Name, Font, FontStyle.Bold) 'Raster350
                    lvMeldungen.Columns(0).Width = 150
                    lvMeldungen.Columns(1).Width = 40
                End If
            End If
            lvMeldungen.Columns(3).Width = 20
            lvMeldungen.Columns(4).Width = 15
            ' Column 2 takes the remaining list width less 10 pixels. For example, a 795-pixel
            ' list with widths 150, 40, 20 and 15 gives 560.
            lvMeldungen.Columns(2).Width = lvMeldungen.Width - lvMeldungen.Columns(1).Width - lvMeldungen.Columns(0).Width - lvMeldungen.Columns(3).Width - lvMeldungen.Columns(4).Width - 10


            Dim i As Integer
            ' Widths stored in AlarmsConfig.txt take precedence over every computed width.
            For i = 0 To X.Length - 1
                If X(i) > 0 Then lvMeldungen.Columns(i).Width = X(i)
            Next


            Me.Font = New System.Drawing.Font(Me.Font.Name, Font, FontStyle.Bold) 'Raster350
            ' Active messages are preferred, and temporary ones are shown only when no active
            ' message exists. With neither, the list stays empty and Timer2 closes the form.
            If MeldeSystem.AnzahlMeldungen = 0 Then
                If MeldeSystem.AnzahlTempMeldungen > 0 Then
                    TempModus = True
                    FülleListe(True, p_Filter)
                End If
            Else
                TempModus = False
                FülleListe(False, p_Filter)
            End If

            glb_MeldeSystemInfoFensterOffen = False
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                Me.Left = 0
                Me.Top = 0
                ' Both branches make the same call; on Windows CE the form is first moved to the
                ' screen origin.
                SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            Else
                SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            End If

            ' Captions are set after the fill, so column 4 shows "»" here whatever sLocale(33)
            ' holds, until the next refill.
            Me.Text = sLocale(17)
            lvMeldungen.Columns(0).Text = sLocale(18)
            lvMeldungen.Columns(1).Text = "NR"
            lvMeldungen.Columns(2).Text = sLocale(19) & Space(20) & "[X]"
            lvMeldungen.Columns(3).Text = "?"
            lvMeldungen.Columns(4).Text = "»"
            SetIcon(Me)

            p_ReadyLoaded = True
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Both modes reset SortOrder to 0, so every switch starts with the default order before the
    ''' refill.
    ''' </summary>
    Private Sub ModusUmschalten()
        TempModus = Not TempModus
        If TempModus = True Then
            SortOrder = 0
        End If
        If TempModus = False Then
            SortOrder = 0
        End If
        FülleListe(TempModus, p_Filter)
    End Sub
    ''' <summary>
    ''' Header clicks: column 0 switches mode, column 1 changes sort (and in normal mode triggers
    ''' collective acknowledgement), column 2 closes the form, column 3 edits the filter.
    ''' </summary>
    Private Sub lvMeldungen_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvMeldungen.ColumnClick
        Try
            If e.Column = 0 Then
                ModusUmschalten()
            End If


            If e.Column = 1 Then
                If TempModus = False Then
                    ' The collective acknowledgement is triggered only when bits for it are
                    ' configured, and is followed by a refill.
                    If Projekt.MeldeFernSammelquittierung_PV.BitAnzahl > 0 Then
                        MeldeSystem.Sammelquittierung_Anstossen()
                        FülleListe(False, p_Filter)
                    End If
                    ' In normal mode the new sort code only takes effect at the next refill,
                    ' because no refill follows the toggle.
                    If SortOrder = 0 Then
                        SortOrder = 1
                    Else
                        SortOrder = 0
                    End If
                Else
                    'Nach Zeit Sortieren
                    If SortOrder = 3 Then
                        SortOrder = 2
                    Else
                        SortOrder = 3
                    End If
                    FülleListe(TempModus, p_Filter)
                End If
            End If
            If e.Column = 2 Then
                Timer1.Enabled = False
                Me.Close()
            End If
            If e.Column = 3 Then
                Dim oldX As Integer
                Dim oldy As Integer
                Dim myForm As frmAlpha
                ' The global desktop origin is replaced by this form's position while the filter
                ' dialog is open and restored afterwards.
                oldX = glb_DesktopX
                oldy = glb_DesktopY
                glb_DesktopX = Me.Left
                glb_DesktopY = Me.Top
                If MouseUnsichtbar Then
                    ShowCursor(0)
                End If

                ' Cancel keeps the old filter. OK replaces it with the entered text, so an empty
                ' entry clears the filter.
                myForm = New frmAlpha(p_Filter, 256)
                myForm.Text = "Filter"
                If myForm.ShowDialog = DialogResult.OK Then
                    p_Filter = myForm.Zeichenfolge
                End If
                myForm.Dispose()

                myForm = Nothing

                glb_DesktopX = oldX
                glb_DesktopY = oldy
                FülleListe(TempModus, p_Filter)
                Me.Text = sLocale(17)
                ' The window title shows the active filter so the user can tell the list is
                ' reduced.
                If p_Filter.Length > 0 Then
                    Me.Text = Me.Text & "   Filter:" & p_Filter
                End If
            End If
        Catch ex As System.Exception

        End Try


    End Sub
    ''' <summary>
    ''' Deletes and rewrites AlarmsConfig.txt with the keys OnLoad understands, plus XPOS and YPOS.
    ''' privFontSize is written even when it is -1, and OnLoad ignores that value because it is not
    ''' positive. Errors are swallowed, so a failed save leaves the file missing or partial.
    ''' </summary>
    Private Sub SaveKonfig()
        Try


            If System.IO.File.Exists(m_ProjectFolder & "AlarmsConfig.txt") Then
                Try
                    System.IO.File.Delete(m_ProjectFolder & "AlarmsConfig.txt")
                Catch ex As System.Exception

                End Try
            End If


            Dim myDataStream As System.IO.StreamWriter = New System.IO.StreamWriter(m_ProjectFolder & "AlarmsConfig.txt")
            myDataStream.WriteLine("C0:" & lvMeldungen.Columns(0).Width.ToString)
            myDataStream.WriteLine("C1:" & lvMeldungen.Columns(1).Width.ToString)
            myDataStream.WriteLine("C2:" & lvMeldungen.Columns(2).Width.ToString)
            myDataStream.WriteLine("C3:" & lvMeldungen.Columns(3).Width.ToString)
            myDataStream.WriteLine("C4:" & lvMeldungen.Columns(4).Width.ToString)
            myDataStream.WriteLine("XPOS:" & Me.Left.ToString)
            myDataStream.WriteLine("YPOS:" & Me.Top.ToString)
            myDataStream.WriteLine("WIDTH:" & Me.Width.ToString)
            myDataStream.WriteLine("HEIGHT:" & Me.Height.ToString)
            myDataStream.WriteLine("FONTSIZE:" & privFontSize.ToString)
            myDataStream.WriteLine("TOPMOST:" & TOPMOSTFlag.ToString)
            myDataStream.Close()

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub frmMeldungsliste_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        ' Tab switches between active and temporary messages; Escape closes the form.
        Select Case e.KeyCode
            Case Keys.Tab
                ModusUmschalten()
                e.Handled = True
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Recomputes the font from the new client height and makes the list fill the client area less
    ''' 5 pixels on each axis.
    ''' </summary>
    Private Sub frmMeldungsliste_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            Dim W As Integer
            Dim H As Integer
            Dim Font As Integer
            W = Me.ClientSize.Width
            H = Me.ClientSize.Height
            Font = GetFontSizeFromHeight(H)
            lvMeldungen.Font = New System.Drawing.Font(Me.Font.Name, Font, FontStyle.Bold) 'Raster350
            lvMeldungen.Left = 0
            lvMeldungen.Top = 0
            lvMeldungen.Width = W - 5
            lvMeldungen.Height = H - 5
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout, releases the images and resets the global window flags. StatusleisteOnTop
    ''' is restored only when the text report is not visible.
    ''' </summary>
    Private Sub frmMeldungsliste_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            SaveKonfig()
            MyImageList.Images.Clear()
            MyImageList = Nothing
            lvMeldungen.Clear()
            Timer1.Enabled = False
            If TextReportSichtbar = False Then
                StatusleisteOnTop = True
            End If
            MeldelisteSichtbar = False
            glbMeldeListeFensterOffen = False
            frmMeldungslisteBinDran = False
        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub frmMeldungsliste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ShowCursor(0) decrements the Windows cursor display count, hiding the pointer while the
        ' option is set.
        If MouseUnsichtbar Then
            ShowCursor(0)
        End If
        SetIcon(Me)
        Me.BringToFront()
        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
        ' Starts the click polling in Timer1_Tick.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' A new selection clears the latch, so the next press on the newly selected row is handled.
    ''' </summary>
    Private Sub lvMeldungen_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvMeldungen.SelectedIndexChanged
        Try
            If lvMeldungen.SelectedIndices.Count = 0 Then
                Exit Sub
            End If
            VerriegeltClick = False
        Catch ex As System.Exception

        End Try

    End Sub


    ''' <summary>
    ''' Periodic supervision: keeps the form topmost unless the info window is open, and refills
    ''' only when MeldeSystem reports a change.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            If glb_MeldeSystemInfoFensterOffen = False Then
                Me.BringToFront()
                SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            End If

            ' With no active messages, the view falls back to temporary ones. With neither, both
            ' timers are stopped and the form closes itself.
            If MeldeSystem.AnzahlMeldungen = 0 Then
                If MeldeSystem.AnzahlTempMeldungen > 0 Then
                    TempModus = True
                    If MeldeSystem.TempMeldungenChanged Then
                        FülleListe(True, p_Filter)
                    End If
                Else
                    Timer2.Enabled = False
                    Timer1.Enabled = False
                    Me.Close()
                End If
            Else
                ' Any change to the active messages switches back to normal mode and raises the
                ' window again.
                If MeldeSystem.HatSichwasGeändert Then
                    TempModus = False
                    FülleListe(False, p_Filter)
                    Me.BringToFront()
                    SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
                End If
            End If
        Catch ex As System.Exception

        End Try

    End Sub

End Class
