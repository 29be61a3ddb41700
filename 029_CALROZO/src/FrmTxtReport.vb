' Shows log and report files from a folder in one window, one file at a time, with buttons to step
' through them. Callers set Ordner, frmTxtReportTextViewtyp and Segment, then call Go. Go sizes
' the window, lets DateiAuswahl fill ListBox1 with the matching files newest first, and loads the
' first one. LoadFile opens the file for shared reading and passes every line through
' RemoveNonAscii, which blanks lines by device and login level and strips control characters. It
' then shows the sorted, de-duplicated lines in TextBox1. Blaettern moves DateiIndex through the
' same list and reloads.
Imports System.IO

Public Class FrmTxtReport

    ''' <summary>
    ''' Last write time of the loaded file, recorded by LoadFile only when TextBox1 already holds
    ''' text naming the message files.
    ''' </summary>
    Private aTach As Date
    ''' <summary>
    ''' Folder that DateiAuswahl scans; Nothing or a missing folder leaves the list empty, so Go
    ''' loads nothing. LoadFile uses an empty value to pick the first of two titles for segments 2,
    ''' 3 and 30.
    ''' </summary>
    Public Ordner As String
    Private NotTop As Boolean
    Private OldStatusleisteOnTop As Boolean
    Enum TextViewTypEnum
        Textreport
        Meldeprotokoll
        SystemLog
        DBReportTabelle_DatumsBezogen
        DBReportTabelle_NamensBezogen
    End Enum
    ''' <summary>
    ''' Selects which files DateiAuswahl lists, so it must be set before Go.
    ''' </summary>
    Public frmTxtReportTextViewtyp As TextViewTypEnum


    Public Segment As Integer       ' für Name und Header
    Private DateiIndex As Integer   ' gezeigte Datei der Liste, Go lädt die erste

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Baut den Bericht auf; die Aufrufer zeigen ihn danach mit Show oder ShowDialog. Die Liste
    ''' hält die Protokolldateien des Ordners, die neueste wird geladen.
    ''' </summary>
    Public Sub Go()
        ' Grows the window to at least half the desktop in each direction but never shrinks it; a
        ' 1920 by 1080 desktop and a 600 by 400 client area give 960 by 540.
        Me.ClientSize = New Size(Math.Max(Me.ClientSize.Width, glb_DesktopW \ 2), Math.Max(Me.ClientSize.Height, glb_DesktopH \ 2))
        DateiAuswahl()
        If ListBox1.Items.Count > 0 Then LoadFile(CStr(ListBox1.Items(0).Tag))
    End Sub


    ''' <summary>
    ''' Maps Segment to a log file under PfadExe: 1 and 8 share the system log, 0 and 10 the error
    ''' log, and 2, 3 and 30 the message file. For any other segment myFile stays Nothing.
    ''' </summary>
    Public Function frmTxtReportGenerateFilename(Optional ByVal VersionsFlag As Integer = Nothing) As String
        Dim myFile As String

        Select Case Segment
            Case 1, 8
                myFile = PfadExe & "\" & FilenameSysLog
            Case 0, 10
                myFile = PfadExe & "\" & FilenameFehlerLog
            Case 2 : myFile = PfadExe & "\" & FilenameMeldung
            Case 3 : myFile = PfadExe & "\" & FilenameMeldung
            Case 30 : myFile = PfadExe & "\" & FilenameMeldung
            Case 4 : myFile = PfadExe & "\" & FilenameGeraeteLog
        End Select

        ' VersionsFlag defaults to 0, so only a nonzero number changes the name: the last
        ' character is dropped and a dot plus the number is appended, with Trim removing Str's
        ' leading blank; "x.LOG" with 2 becomes "x.LO.2".
        If VersionsFlag <> Nothing Then
            myFile = Strings.Left(myFile, myFile.Length - 1) & "." & Trim(Str(VersionsFlag))
        End If

        frmTxtReportGenerateFilename = myFile
    End Function


    Public Sub LoadFile(ByVal Filename As String)
        Dim Zeile As String
        Dim intLineNr As Integer
        Dim intMaxlen As Integer
        Dim ObjBayyTmpCtrl As System.Object
        Dim TextAusgabeBox As System.Windows.Forms.TextBox


        intLineNr = 0

        ' Segments without a case keep the window's current title.
        Select Case Segment
            Case 1
                Me.Text = "System-Meldungen"
            Case 7
                Me.Text = "Fehlermeldungen"
            Case 2
                If Me.Ordner = "" Then
                    Me.Text = CType(RESO_OBJ, System.String)
                Else
                    Me.Text = CType(RESO_OBJ2, System.String)
                End If
            Case 3
                If Me.Ordner = "" Then
                    Me.Text = CType(RESO_OBJ3, System.String)
                Else
                    Me.Text = CType(RESO_OBJ4, System.String)
                End If
            Case 30
                If Me.Ordner = "" Then
                    Me.Text = CType(RESO_OBJ52, System.String)
                Else
                    Me.Text = CType(RESO_OBJ53, System.String)
                End If
            Case 4
                Me.Text = "Geräteliste"
            Case ELO_DEVELOPER
                Me.Text = "Nachricht"
        End Select

        ' Für Meldeprotokoll
        ' Neue Datei öffnen !!
        If InStr(TextBox1.Text, FilenameMeldung) > 0 _
         Or InStr(TextBox1.Text, FilenameMeldungXML) > 0 Then
            ' The test reads the text still in TextBox1 from an earlier load, not the file being
            ' opened.
            Linie1.Visible = False
            aTach = File.GetLastWriteTime(Filename)
        End If

            Try
                ' A missing file ends the load without a message, leaving TextBox1 and the list as
                ' they are.
                If FileIO.FileSystem.FileExists(Filename) = False Then
                    Exit Sub
                End If

            Catch exc As Exception

                ' Only an exact match of this German system text counts as a missing file; any
                ' other error appends a marker line and is written to the error log.
                If exc.Message = "Die angegebene Datei kann nicht gefunden werden." Then
                    TextBox1.Text = TextBox1.Text + OWOW_OBJ + vbCrLf
                Else
                    TextBox1.Text = TextBox1.Text + "###### " & RESO_OBJ5 + vbCrLf
                    EventlogSchreiben(exc.ToString, FilenameError)
                End If
                Exit Sub
            End Try


        Dim reader As FileStream
        Dim sr As StreamReader

        Do
            Try
                ' Sharing ReadWrite and Delete lets the file be read while another process still
                ' writes it. If opening fails, Retry tries again and Cancel ends the load with
                ' nothing shown.
                reader = New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite Or System.IO.FileShare.Delete)
                ' Das System-Log (.VLO) ist UTF-16 ohne Kennung.
                sr = New StreamReader(reader, If(IsUniCode(Filename), System.Text.Encoding.Unicode, System.Text.Encoding.Default))
                Exit Do
            Catch
            End Try
            Select Case MsgBox(OWOW_OBJ & vbCrLf & "Datei: " & Filename, MsgBoxStyle.RetryCancel _
                        Or MsgBoxStyle.Exclamation, RESO_OBJ6)
                Case MsgBoxResult.Retry
                Case Else
                    Exit Sub
            End Select
        Loop

        Try
        Me.ListBox1.Visible = False
        TextBox1.Visible = True
        ObjBayyTmpCtrl = TextBox1
        TextAusgabeBox = ObjBayyTmpCtrl
        intMaxlen = 0

        Dim temp As String
        Dim allLines As New ArrayList
        Dim counter As Integer = 0

        Do

            temp = Nothing
            Zeile = Nothing

            ' Each pass rereads the whole file to test whether it holds only whitespace; such a
            ' file yields one empty line and ends the loop.
            Select Case ReadAllTextShared(Filename).Trim.Length

                Case = 0

                    Application.DoEvents()
                    allLines.Add("")
                    TextAusgabeBox.Text = TextAusgabeBox.Text & "" & vbCrLf
                    Exit Do
                Case Else


                    temp = sr.ReadLine

                    Zeile = temp

                    Application.DoEvents()

                    ' Rausnehmen der Steuer-Zeichen
                    Zeile = Replace(Zeile, vbTab, " ")

                    ' When RemoveNonAscii filters characters, this CR (13) is dropped and the LF
                    ' kept; at level 0 both stay, and TrimEnd below removes either ending.
                    Zeile = Zeile & vbCrLf

                    '*** Versuch
                    RemoveNonAscii(Zeile)

                    ' TextBox1 fills line by line while reading, and the sorted list set below
                    ' then replaces this text.
                    TextAusgabeBox.Text = TextAusgabeBox.Text & Zeile

                    ' Duplicates are dropped only when the whole filtered line matches exactly.
                    temp = Zeile.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                    If allLines.Contains(temp) = False Then allLines.Add(temp)
                    counter += 1

            End Select

        Loop Until sr.EndOfStream = True

        ' The lines are sorted with the default string comparer, so the display is alphabetical
        ' rather than in file order. Blanked lines (gNix) appear only once.
        allLines.Sort()

        TextAusgabeBox.Lines = allLines.ToArray(GetType(String))

        If TextAusgabeBox.Lines.Length > 0 AndAlso TextAusgabeBox.Lines(TextAusgabeBox.Lines.Length - 1) = "" Then TextAusgabeBox.Lines(TextAusgabeBox.Lines.Length - 1) = vbNullString
        allLines = Nothing


        ' Erster Chr immer 0 ?
        ' Dann Protokollfile reins chrieben
        If Zeile <> "" AndAlso Asc(Zeile) = 0 Then GoTo kleinerNull


    ' Für Meldeprotokoll
kleinerNull:

        Finally
            reader.Close()
            sr.Close()
        End Try

    End Sub

    ' Für alle die Zeilen mit Meldungen anderer Geräte ausfiltern
    Private Sub RemoveNonAscii(ByRef Instring As String)
        Const AsciiLimit As Integer = 32
        Const AsciiUp As Integer = 126


        Dim C As New Char
        Dim WorkString As New String("")


        ' Search all users
        If InStr(Instring, CalrozoMeasureDevice.UserDevice(0)) > 0 Then
            Instring = gNix
            Exit Sub
        Else
            Select Case CalrozoUsers.UserLogInLevel

                Case 0 : Exit Sub
                Case 1 : If Instring.Substring(0, CalrozoMeasureDevice.DeviceId.ToString.Length) <> CalrozoMeasureDevice.DeviceId.ToString _
                        Or InStr(CalrozoMeasureDevice.UserDevice(0), CalrozoUsers.UserName(ActiveUserInternalPos)) < 1 Then Instring = gNix

                Case Else
                    If Instring = gNix Then Exit Sub
                    If InStr(Instring, CalrozoMeasureDevice.UserId(SystemuserId)) > 0 Then Exit Sub
                    If InStr(Instring, "10") > 0 Then ' LogBer system log
                        Instring = gNix
                        Exit Sub
                    End If

            End Select

        End If

        ' Lines of level 1 and above that were not blanked get this far with text to filter.
        If Instring <> gNix Then
            ' Ausfiltern der Trennzeichen
            ' Vergleiche:    10 = Zeilenvorschub
            'AscII == 0 to 31
            ' Space == 32 !
            ' 127        !!!


            For Each C In Instring
                ' Keeps LF (10), codes 32 to 126 and anything above 127 (AsciiLimit + 95), so only
                ' controls other than LF and DEL 127 go; "a" & vbCrLf becomes "a" & vbLf.
                If (Asc(C) = 10) Or _
                        (Asc(C) > AsciiLimit + 95) Or _
                        (Asc(C) >= AsciiLimit And Asc(C) <= AsciiUp) Then
                    WorkString = WorkString & C
                End If
            Next

            Instring = WorkString
        End If

    End Sub


    ''' <summary>
    ''' Uses the same sharing as LoadFile so the emptiness test also works on a file that is held
    ''' open; only the length of the decoded text is used.
    ''' </summary>
    Private Function ReadAllTextShared(ByVal Filename As String) As String
        Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
            Using r As New StreamReader(fs)
                Return r.ReadToEnd()
            End Using
        End Using
    End Function

    Private Sub FrmTxtReport_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    Private Sub FrmTxtReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Text und Dateiliste füllen das Fenster über der Linie, die Knöpfe stehen darunter.
        Dim unten As Integer = Me.ClientSize.Height - ButtonExit.Height - 4
        TextBox1.SetBounds(8, 4, Me.ClientSize.Width - 16, unten - 16)
        ' ListBox1 shares the text box's rectangle, so LoadFile swaps between them by visibility
        ' alone.
        ListBox1.Bounds = TextBox1.Bounds
        Linie1.SetBounds(8, unten - 8, Me.ClientSize.Width - 16, 4)
        ButtonZuRueck.Location = New Point(8, unten)
        ButtonExit.Location = New Point((Me.ClientSize.Width - ButtonExit.Width) \ 2, unten)
        ButtonVor.Location = New Point(Me.ClientSize.Width - ButtonVor.Width - 8, unten)
    End Sub


    Public Function GenerateFilename() As String
        ' Builds the segment's file name twice, drops its last character and appends ".101".
        GenerateFilename = Strings.Left(frmTxtReportGenerateFilename(), CStr(frmTxtReportGenerateFilename()).Length - 1) + ".101"
    End Function

    Public Sub Blaettern(ByVal Distance As Integer)

        ' For segment 9, the current text is kept in TextBox2 before the next file replaces it.
        If Segment = 9 Then Me.TextBox2.Text = Me.TextBox1.Text
        ' Die Liste hält die neueste Datei zuerst: Vor (1) zeigt die nächst neuere, Zurück (-1) die ältere.
        If DateiIndex - Distance < 0 Or DateiIndex - Distance >= ListBox1.Items.Count Then Exit Sub
        ' With three files and index 1, Vor moves to 0 and Zurück to 2; at either end of the list
        ' the call does nothing.
        DateiIndex -= Distance
        ' LoadFile appends to TextBox1.Text, so the old text must be cleared first.
        Me.TextBox1.Text = Nothing
        LoadFile(CStr(ListBox1.Items(DateiIndex).Tag))
    End Sub


    Private Sub ButtonVor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonVor.Click
        Blaettern(1)
        Me.Timer1.Enabled = False
    End Sub

    Private Sub ButtonZuRueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonZuRueck.Click
        Blaettern(-1)
        Me.Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Listet die Protokolldateien des Ordners, die neueste zuerst: Meldeprotokoll *.MEL, DB-Report
    ''' die CSV-Protokolle des Segments (*n.CSV), sonst das System-Log *.VLO.
    ''' </summary>
    Private Sub DateiAuswahl()
        ListBox1.Items.Clear()
        If Ordner Is Nothing OrElse Not Directory.Exists(Ordner) Then Exit Sub
        ' The >= test covers both DB report types because they are the last two enum members;
        ' Segment 3 gives the pattern "*3.CSV".
        Dim muster As String = If(frmTxtReportTextViewtyp = TextViewTypEnum.Meldeprotokoll, "*.MEL", If(frmTxtReportTextViewtyp >= TextViewTypEnum.DBReportTabelle_DatumsBezogen, "*" & Segment & ".CSV", "*.VLO"))
        For Each datei As FileInfo In New DirectoryInfo(Ordner).GetFiles(muster).OrderByDescending(Function(f) f.LastWriteTime)
            ' Each item shows the file name and keeps the full path in Tag, which Go and Blaettern
            ' pass to LoadFile.
            ListBox1.Items.Add(datei.Name).Tag = datei.FullName
        Next
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub



    Private Sub FrmTxtReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub FrmTxtReport_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub

    Private Sub ListBox1_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click

    End Sub


End Class
