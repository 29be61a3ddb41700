''' <summary>
''' Lets the user configure nine numbered slots, each holding a CSV column, a factor, an offset and
''' a line color, plus a y-axis legend, all kept in DBReportINI(Segment). On load the form restores
''' its saved size and position, reads the headers of the last chosen CSV file to fill the combo
''' boxes, and shows the stored values. The open-folder picture picks another CSV file from
''' Protokollpfad and refills the lists from its headers. Clicking a factor or offset box goes
''' through Eingabe, and clicking a swatch goes through ColorClick. The back button copies every
''' field into DBReportINI(Segment), persists it with SchreibeDBReportINI and closes, while a 100 ms
''' timer also closes the form as soon as the shared glbEingabeDialogeSchliessen flag turns True.
''' </summary>
Public Class frmDiagrammSetup

#Region "Variablen"
    ''' <summary>
    ''' Polls the shared close flag; it is started only at the end of Form2_Load and is stopped and
    ''' disposed in FormClosed.
    ''' </summary>
    Private WithEvents VonAussenSchliessenUeberwachung As New Timer
#End Region

#Region "Form"

    ''' <summary>
    ''' The shared close flag is reset before the form shows, so a True left over from an earlier
    ''' dialog does not make the polling timer close this form on its first tick.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist Pflicht für den Windows Form-Designer.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        glbEingabeDialogeSchliessen = False

    End Sub

#End Region

#Region "Buttons"

    Private Sub ZurückButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZurückButton.Click

        ' Any exception in the copy steps shows its number and description and closes the form;
        ' values assigned before the failing step stay in DBReportINI(Segment), but
        ' SchreibeDBReportINI is not reached, so nothing is persisted.
        Try

            ' For each of the nine slots, an empty selection is stored as Nothing, which
            ' Form2_Load later hands back as SelectedItem and so leaves the box unselected.
            If CBoxAuswahl1.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(1) = Nothing
            Else
                DBReportINI(Segment).LastCol_(1) = CBoxAuswahl1.SelectedItem
            End If
            If CBoxAuswahl2.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(2) = Nothing
            Else
                DBReportINI(Segment).LastCol_(2) = CBoxAuswahl2.SelectedItem
            End If
            If CBoxAuswahl3.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(3) = Nothing
            Else
                DBReportINI(Segment).LastCol_(3) = CBoxAuswahl3.SelectedItem
            End If
            If CBoxAuswahl4.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(4) = Nothing
            Else
                DBReportINI(Segment).LastCol_(4) = CBoxAuswahl4.SelectedItem
            End If
            If CBoxAuswahl5.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(5) = Nothing
            Else
                DBReportINI(Segment).LastCol_(5) = CBoxAuswahl5.SelectedItem
            End If
            If CBoxAuswahl6.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(6) = Nothing
            Else
                DBReportINI(Segment).LastCol_(6) = CBoxAuswahl6.SelectedItem
            End If
            If CBoxAuswahl7.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(7) = Nothing
            Else
                DBReportINI(Segment).LastCol_(7) = CBoxAuswahl7.SelectedItem
            End If
            If CBoxAuswahl8.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(8) = Nothing
            Else
                DBReportINI(Segment).LastCol_(8) = CBoxAuswahl8.SelectedItem
            End If
            If CBoxAuswahl9.SelectedItem Is Nothing Then
                DBReportINI(Segment).LastCol_(9) = Nothing
            Else
                DBReportINI(Segment).LastCol_(9) = CBoxAuswahl9.SelectedItem
            End If

            ' Factor and offset boxes hold text (set from Eingabe or from ToString on load) and
            ' are parsed back to numbers here; how invalid text is treated depends on
            ' ConvertString2Double.
            DBReportINI(Segment).Faktor_(1) = ConvertString2Double(Faktor1.Text)
            DBReportINI(Segment).Faktor_(2) = ConvertString2Double(Faktor2.Text)
            DBReportINI(Segment).Faktor_(3) = ConvertString2Double(Faktor3.Text)
            DBReportINI(Segment).Faktor_(4) = ConvertString2Double(Faktor4.Text)
            DBReportINI(Segment).Faktor_(5) = ConvertString2Double(Faktor5.Text)
            DBReportINI(Segment).Faktor_(6) = ConvertString2Double(Faktor6.Text)
            DBReportINI(Segment).Faktor_(7) = ConvertString2Double(Faktor7.Text)
            DBReportINI(Segment).Faktor_(8) = ConvertString2Double(Faktor8.Text)
            DBReportINI(Segment).Faktor_(9) = ConvertString2Double(Faktor9.Text)

            DBReportINI(Segment).Offset_(1) = ConvertString2Double(Offset1.Text)
            DBReportINI(Segment).Offset_(2) = ConvertString2Double(Offset2.Text)
            DBReportINI(Segment).Offset_(3) = ConvertString2Double(Offset3.Text)
            DBReportINI(Segment).Offset_(4) = ConvertString2Double(offset4.Text)
            DBReportINI(Segment).Offset_(5) = ConvertString2Double(offset5.Text)
            DBReportINI(Segment).Offset_(6) = ConvertString2Double(Offset6.Text)
            DBReportINI(Segment).Offset_(7) = ConvertString2Double(Offset7.Text)
            DBReportINI(Segment).Offset_(8) = ConvertString2Double(Offset8.Text)
            DBReportINI(Segment).Offset_(9) = ConvertString2Double(Offset9.Text)

            ' With no y-axis item chosen the legend is stored as an empty string rather than
            ' Nothing, unlike the column slots above.
            If ComboBoxyachse.SelectedItem Is Nothing Then
                DBReportINI(Segment).LegendY = ""
            Else
                DBReportINI(Segment).LegendY = ComboBoxyachse.SelectedItem
            End If
            ' Persists only after all slots and the legend are copied, so the written settings
            ' always hold the whole form state.
            SchreibeDBReportINI(Segment)
            Me.Close()

        Catch

            MessageBox.Show("Fehlernummer: " & Err.Number & Chr(13) & "Beschreibung: " & Err.Description)

            Me.Close()

        End Try

    End Sub

#End Region

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Calls ShowCursor(0) only when MouseUnsichtbar is set; the cursor state is not restored
        ' anywhere in this form.
        If MouseUnsichtbar Then
            ShowCursor(0)
        End If

        Try

            ' Without any CSV file in Protokollpfad there is nothing to configure, so the form
            ' closes before any geometry or controls are set up.
            Dim files() As String = System.IO.Directory.GetFiles(Protokollpfad, "*.CSV")

            If files.Length = 0 Then
                Me.Close()
                Exit Sub
            End If

            ' Keeps the form above other windows; PicBoxOpen_Click lowers it temporarily so the
            ' file dialog can come to the front.
            SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)

            'lesen der bitmaps ausm resourcen
            Dim aAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim bmpStream As IO.Stream

            ' Each image is loaded from an embedded resource by its full manifest name; a wrong
            ' name returns no stream and the Bitmap constructor then throws into the Catch below.
            bmpStream = aAssembly.GetManifestResourceStream("CALROZO.SYSTEM_pallette.bmp")
            PictureBox2.Image = New System.Drawing.Bitmap(bmpStream)
            bmpStream = aAssembly.GetManifestResourceStream("CALROZO.SYSTEM_Faktor_32_bw.bmp")
            PictureBox3.Image = New System.Drawing.Bitmap(bmpStream)
            bmpStream = aAssembly.GetManifestResourceStream("CALROZO.SYSTEM_Offset_32_BW.bmp")
            PictureBox4.Image = New System.Drawing.Bitmap(bmpStream)
            bmpStream = aAssembly.GetManifestResourceStream("CALROZO.SYSTEM_Open folder.bmp")
            PicBoxOpen.Image = New System.Drawing.Bitmap(bmpStream)
            bmpStream = aAssembly.GetManifestResourceStream("CALROZO.SYSTEM_quit_2.bmp")
            ZurückButton.Image = New System.Drawing.Bitmap(bmpStream)
            bmpStream.Close()

            ' Saved width is used only if it lies between 315 and the screen width; otherwise the
            ' form takes the full screen width and that value is written back, e.g. a stored 200
            ' on a 1920-pixel screen becomes 1920.
            If DBReportINI(Segment).width2 > Screen.PrimaryScreen.Bounds.Width Or DBReportINI(Segment).width2 < 315 Then
                Me.Width = Screen.PrimaryScreen.Bounds.Width
                DBReportINI(Segment).width2 = Me.Width
            Else
                Me.Width = DBReportINI(Segment).width2
            End If
            ' Same rule for height with a lower bound of 219: a stored 100 on a 1080-pixel screen
            ' becomes 1080 and is saved back.
            If DBReportINI(Segment).height2 > Screen.PrimaryScreen.Bounds.Height Or DBReportINI(Segment).height2 < 219 Then
                Me.Height = Screen.PrimaryScreen.Bounds.Height
                DBReportINI(Segment).height2 = Me.Height
            Else
                Me.Height = DBReportINI(Segment).height2
            End If
            ' Only a left edge beyond the screen width is reset to 0; negative or partly
            ' off-screen values are kept as stored.
            If DBReportINI(Segment).left2 > Screen.PrimaryScreen.Bounds.Width Then 'nicht voll raus
                Me.Left = 0
                DBReportINI(Segment).left2 = Me.Left
            Else
                Me.Left = DBReportINI(Segment).left2
            End If
            If DBReportINI(Segment).top2 > Screen.PrimaryScreen.Bounds.Height Then 'nicht voll raus
                Me.Top = 0
                DBReportINI(Segment).top2 = Me.Top
            Else
                Me.Top = DBReportINI(Segment).top2
            End If

            ' Tracks whether the combo boxes were filled from a CSV file; restoring selections
            ' into empty lists would have nothing to match.
            Dim VorherCSVLesen As Boolean = False
            If DBReportINI(Segment).LastDatei <> Nothing Then
                ' A stored path that no longer exists is skipped silently, leaving the column
                ' lists empty until a file is chosen with PicBoxOpen.
                If System.IO.File.Exists(DBReportINI(Segment).LastDatei) Then
                    CSV_Ueberschriften_Lesen(DBReportINI(Segment).LastDatei)
                    Comboboxfuellen()
                    VorherCSVLesen = True
                End If
            End If

            ' farbe_schreiben gets both the stored color and the slot number, and its returned
            ' Color fills the swatch for that slot.
            Color1.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(1), 1)
            Color2.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(2), 2)
            Color3.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(3), 3)
            Color4.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(4), 4)
            Color5.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(5), 5)
            Color6.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(6), 6)
            Color7.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(7), 7)
            Color8.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(8), 8)
            Color9.BackColor = farbe_schreiben(DBReportINI(Segment).linecolor_(9), 9)

            If VorherCSVLesen Then
                ' Assigning SelectedItem selects the matching list entry; a stored column name not
                ' present in the current file's headers leaves that box without a selection.
                CBoxAuswahl1.SelectedItem = DBReportINI(Segment).LastCol_(1)
                CBoxAuswahl2.SelectedItem = DBReportINI(Segment).LastCol_(2)
                CBoxAuswahl3.SelectedItem = DBReportINI(Segment).LastCol_(3)
                CBoxAuswahl4.SelectedItem = DBReportINI(Segment).LastCol_(4)
                CBoxAuswahl5.SelectedItem = DBReportINI(Segment).LastCol_(5)
                CBoxAuswahl6.SelectedItem = DBReportINI(Segment).LastCol_(6)
                CBoxAuswahl7.SelectedItem = DBReportINI(Segment).LastCol_(7)
                CBoxAuswahl8.SelectedItem = DBReportINI(Segment).LastCol_(8)
                CBoxAuswahl9.SelectedItem = DBReportINI(Segment).LastCol_(9)
                ComboBoxyachse.SelectedItem = DBReportINI(Segment).LegendY
            End If

            ' Factors and offsets are shown whether or not a CSV file was read, so these values
            ' survive even when the column lists stay empty.
            Faktor1.Text = DBReportINI(Segment).Faktor_(1).ToString
            Faktor2.Text = DBReportINI(Segment).Faktor_(2).ToString
            Faktor3.Text = DBReportINI(Segment).Faktor_(3).ToString
            Faktor4.Text = DBReportINI(Segment).Faktor_(4).ToString
            Faktor5.Text = DBReportINI(Segment).Faktor_(5).ToString
            Faktor6.Text = DBReportINI(Segment).Faktor_(6).ToString
            Faktor7.Text = DBReportINI(Segment).Faktor_(7).ToString
            Faktor8.Text = DBReportINI(Segment).Faktor_(8).ToString
            Faktor9.Text = DBReportINI(Segment).Faktor_(9).ToString

            Offset1.Text = DBReportINI(Segment).Offset_(1).ToString
            Offset2.Text = DBReportINI(Segment).Offset_(2).ToString
            Offset3.Text = DBReportINI(Segment).Offset_(3).ToString
            offset4.Text = DBReportINI(Segment).Offset_(4).ToString
            offset5.Text = DBReportINI(Segment).Offset_(5).ToString
            Offset6.Text = DBReportINI(Segment).Offset_(6).ToString
            Offset7.Text = DBReportINI(Segment).Offset_(7).ToString
            Offset8.Text = DBReportINI(Segment).Offset_(8).ToString
            Offset9.Text = DBReportINI(Segment).Offset_(9).ToString

            ' The border is removed only after size and position are applied, so the restored
            ' Width and Height are the final outer size of the borderless form.
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

            ' Starts polling only once loading has finished; an early Close for missing CSV files
            ' exits before this point, so the timer is never started in that case.
            VonAussenSchliessenUeberwachung.Interval = 100
            VonAussenSchliessenUeberwachung.Enabled = True

        Catch

            MessageBox.Show("frmDiagramm Setup Load" & Chr(13) & Chr(10) & "Fehlernummer: " & Err.Number & Chr(13) & "Beschreibung: " & Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds all ten combo boxes from the header arrays filled by CSV_Ueberschriften_Lesen, so
    ''' it must run after that call; clearing first also drops any current selections.
    ''' </summary>
    Public Sub Comboboxfuellen()

        Try

            CBoxAuswahl1.Items.Clear()
            CBoxAuswahl2.Items.Clear()
            CBoxAuswahl3.Items.Clear()
            CBoxAuswahl4.Items.Clear()
            CBoxAuswahl5.Items.Clear()
            CBoxAuswahl6.Items.Clear()
            CBoxAuswahl7.Items.Clear()
            CBoxAuswahl8.Items.Clear()
            CBoxAuswahl9.Items.Clear()
            ComboBoxyachse.Items.Clear()

            'füllen der comboboxen
            Dim i As Integer
            ' The loop runs from 0 to csv_ueberschriften_anzahl + 1, e.g. a count of 3 visits
            ' indexes 0 through 4, five entries in all.
            For i = 0 To csv_ueberschriften_anzahl + 1

                ' The nine column boxes only get non-empty headers from CSV_Ueberschriften, while
                ' the y-axis box below takes every entry of CSV_UeberschriftenAlle, empty ones
                ' included, so the two kinds of list can differ in length.
                If CSV_Ueberschriften(i) <> Nothing Then
                    CBoxAuswahl1.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl2.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl3.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl4.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl5.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl6.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl7.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl8.Items.Add(CSV_Ueberschriften(i))
                    CBoxAuswahl9.Items.Add(CSV_Ueberschriften(i))
                End If
                ComboBoxyachse.Items.Add(CSV_UeberschriftenAlle(i))

            Next

            ' A trailing empty entry lets the user clear a slot; choosing it stores an empty
            ' string rather than Nothing in ZurückButton_Click.
            CBoxAuswahl1.Items.Add("")
            CBoxAuswahl2.Items.Add("")
            CBoxAuswahl3.Items.Add("")
            CBoxAuswahl4.Items.Add("")
            CBoxAuswahl5.Items.Add("")
            CBoxAuswahl6.Items.Add("")
            CBoxAuswahl7.Items.Add("")
            CBoxAuswahl8.Items.Add("")
            CBoxAuswahl9.Items.Add("")
            ComboBoxyachse.Items.Add("")

        Catch

            MessageBox.Show("Error : " & Err.Number & Chr(13) & "Beschreibung: " & Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the color picker for one slot; the chosen slot is handed over through the shared
    ''' farbauswahl variable, set before ShowDialog.
    ''' </summary>
    Public Sub ColorClick(ByVal Index As Integer)

        Dim f2 As New frmColorPicker
        With f2

            farbauswahl = Index 'farbe setzen

            ' Width and Height are this form's size, not the screen, so the picker is centred
            ' within this form's extent, offset by its own half size.
            .Left = Me.Width / 2 - .Width / 2
            .Top = Me.Height / 2 - .Height / 2
            .ShowDialog()

            ' After the dialog closes the swatch color is rebuilt from the stored linecolor_ entry
            ' for the slot rather than from any value returned by the dialog; a cancelled dialog
            ' therefore simply shows the stored color again.
            Dim ColorTmp As Color = farbe_schreiben(DBReportINI(Segment).linecolor_(farbauswahl), farbauswahl)
            ' Index outside 1 to 9 matches no case, so no swatch changes.
            Select Case Index

                Case 1
                    Color1.BackColor = ColorTmp
                Case 2
                    Color2.BackColor = ColorTmp
                Case 3
                    Color3.BackColor = ColorTmp
                Case 4
                    Color4.BackColor = ColorTmp
                Case 5
                    Color5.BackColor = ColorTmp
                Case 6
                    Color6.BackColor = ColorTmp
                Case 7
                    Color7.BackColor = ColorTmp
                Case 8
                    Color8.BackColor = ColorTmp
                Case 9
                    Color9.BackColor = ColorTmp

            End Select

        End With
        f2.Dispose()
        f2 = Nothing

    End Sub

    ''' <summary>
    ''' Each swatch handler passes its fixed slot number, 1 to 9, to ColorClick.
    ''' </summary>
    Private Sub Color1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color1.Click
        ColorClick(1)
    End Sub

    Private Sub Color2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color2.Click
        ColorClick(2)
    End Sub

    Private Sub Color3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color3.Click
        ColorClick(3)
    End Sub

    Private Sub Color4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color4.Click
        ColorClick(4)
    End Sub

    Private Sub Color5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color5.Click
        ColorClick(5)
    End Sub

    Private Sub Color6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color6.Click
        ColorClick(6)
    End Sub

    Private Sub Color7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color7.Click
        ColorClick(7)
    End Sub

    Private Sub Color8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color8.Click
        ColorClick(8)
    End Sub

    Private Sub Color9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color9.Click
        ColorClick(9)
    End Sub

    Private Sub PicBoxOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicBoxOpen.Click

        Try

            ' Drops the topmost state so the file-selection dialog is not hidden behind this form,
            ' and restores it afterwards with the same call.
            SetActiveWindowPos(GetHwnd(Me), HWND_NOTOPMOST, Me.Left, Me.Top, 0, 0, 67)

            Dim frm As New frmDateiAuswahl(Protokollpfad, "*.CSV", "Protokolle auswählen")
            Dim erg As DialogResult = frm.ShowDialog()
            ' The chosen name is appended directly to Protokollpfad, so that path must already end
            ' with a directory separator for the stored full path to be valid.
            If erg = DialogResult.OK Then
                DBReportINI(Segment).LastDatei = Protokollpfad & frm.Dateiname ' File Name
            End If
            frm.Dispose()

            SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)

            System.Threading.Thread.Sleep(50)

            ' Headers are reread from LastDatei even when the dialog was cancelled, so the
            ' previously chosen file is read again in that case.
            CSV_Ueberschriften_Lesen(DBReportINI(Segment).LastDatei)

            ' In the date-based table view the lists are filled only while the y-axis box is still
            ' empty, so existing selections are kept; in any other view they are always rebuilt,
            ' which clears the current selections.
            If frmDiagrammTextViewtyp = TextViewTypEnum.DBReportTabelle_DatumsBezogen Then

                If ComboBoxyachse.Items.Count = 0 Then
                    Comboboxfuellen()
                End If

            Else

                Comboboxfuellen()

            End If


        Catch

            MessageBox.Show("form1 Datei öffnen" & Chr(13) & Chr(10) & "Fehlernummer: " & Err.Number & Chr(13) & "Beschreibung: " & Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the edited value as text, or the original text M when the dialog is cancelled or the
    ''' entry comes back empty; e.g. M = "1.5" and Cancel returns "1.5".
    ''' </summary>
    Public Function Eingabe(ByVal M As String) As String

        Dim newForm As New frmNumerisch
        Dim Wert As Decimal

        ' M is converted implicitly to Decimal; text that is not a number raises a conversion
        ' exception, which this method does not catch.
        Wert = M

        ' Input limits and the starting value are passed to frmNumerisch through the shared
        ' stfrmNumerisch structure, allowing -10000 to 10000 with Komma set to 3.
        stfrmNumerisch.value = Wert
        stfrmNumerisch.MinWert = -10000
        stfrmNumerisch.MaxWert = 10000
        stfrmNumerisch.sMinWert = stfrmNumerisch.MinWert.ToString
        stfrmNumerisch.sMaxWert = stfrmNumerisch.MaxWert.ToString
        stfrmNumerisch.sValue = M
        stfrmNumerisch.Komma = 3


        If newForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If stfrmNumerisch.sValue <> "" Then
                ' The OK result goes through sValKomma before it is written back into the text
                ' box.
                Return (sValKomma(stfrmNumerisch.sValue))
            Else
                Return M
            End If
        Else 'abbrechen
            Return M
        End If

    End Function

    ''' <summary>
    ''' Each factor box reopens the numeric dialog with its own current text and takes whatever
    ''' Eingabe returns.
    ''' </summary>
    Private Sub Faktor1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor1.Click
        Faktor1.Text = Eingabe(Faktor1.Text)
    End Sub

    Private Sub Faktor2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor2.Click
        Faktor2.Text = Eingabe(Faktor2.Text)
    End Sub

    Private Sub Faktor3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor3.Click
        Faktor3.Text = Eingabe(Faktor3.Text)
    End Sub

    Private Sub Faktor4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor4.Click
        Faktor4.Text = Eingabe(Faktor4.Text)
    End Sub

    Private Sub Faktor5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor5.Click
        Faktor5.Text = Eingabe(Faktor5.Text)
    End Sub

    Private Sub Faktor6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor6.Click
        Faktor6.Text = Eingabe(Faktor6.Text)
    End Sub

    Private Sub Faktor7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor7.Click
        Faktor7.Text = Eingabe(Faktor7.Text)
    End Sub

    Private Sub Faktor8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor8.Click
        Faktor8.Text = Eingabe(Faktor8.Text)
    End Sub

    Private Sub Faktor9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Faktor9.Click
        Faktor9.Text = Eingabe(Faktor9.Text)
    End Sub

    ''' <summary>
    ''' Offset boxes use the same Eingabe path; the values reach DBReportINI only when ZurückButton
    ''' is clicked.
    ''' </summary>
    Private Sub Offset1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset1.Click
        Offset1.Text = Eingabe(Offset1.Text)
    End Sub

    Private Sub Offset2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset2.Click
        Offset2.Text = Eingabe(Offset2.Text)
    End Sub

    Private Sub Offset3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset3.Click
        Offset3.Text = Eingabe(Offset3.Text)
    End Sub

    Private Sub offset4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles offset4.Click
        offset4.Text = Eingabe(offset4.Text)
    End Sub

    Private Sub offset5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles offset5.Click
        offset5.Text = Eingabe(offset5.Text)
    End Sub

    Private Sub Offset6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset6.Click
        Offset6.Text = Eingabe(Offset6.Text)
    End Sub


    Private Sub Offset7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset7.Click
        Offset7.Text = Eingabe(Offset7.Text)
    End Sub


    Private Sub Offset8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset8.Click
        Offset8.Text = Eingabe(Offset8.Text)
    End Sub


    Private Sub Offset9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset9.Click
        Offset9.Text = Eingabe(Offset9.Text)
    End Sub


    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick

        ' Closes the form once the shared flag is set; the timer is disabled first so later ticks
        ' do not call Close again.
        If glbEingabeDialogeSchliessen Then
            VonAussenSchliessenUeberwachung.Enabled = False
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Stops and releases the polling timer whichever way the form was closed, so no Tick runs
    ''' after the form is gone.
    ''' </summary>
    Private Sub frmDiagrammSetup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        VonAussenSchliessenUeberwachung.Enabled = False
        VonAussenSchliessenUeberwachung.Dispose()
    End Sub

End Class
