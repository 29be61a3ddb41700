' Keeps a database report control's display settings in key=value INI files in the project folder,
' and ties those settings to loading and scale display. LoadINI picks a file from the picture
' number, field number and optional table name, falls back to a DEFAULT file, strips "//" comments
' and passes each split line to ReadValue. SaveINI writes the same kinds of keys back.
' SetMaxValuesVisible and GetBlockSize size the visible data window per data source, and a window
' change cancels loading and restarts LoadValues on a background thread. BerechtigungVorhanden
' gates actions behind a login dialog, and UpdateScaleFields pushes each channel's current value,
' color and range to the Skala objects in the scale field list.
Imports System.Drawing
Imports System.Text
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports VB = Microsoft.VisualBasic

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Zugriffsvariablen"

#End Region

    ''' <summary>
    ''' Länge eines Datenbereichs ermitteln, ab Index startIndex.
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <param name="maxCount">Aktuell maximal darstellbare anzahl von Werten</param>
    ''' <param name="startIndex">Startindex, von dem aus die Länge ermittelt werden soll (ab hier kommen dann WEITERE maxCount Werte)</param>
    ''' <returns>Anzahl der Greenline-Werte, die in den Bereich "maxCount" passen</returns>
    ''' <remarks></remarks>
    Private Function GetBlockSize(ByVal filename As String, ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer
        ' length starts at 0, so the result is 0 when the file is missing or empty, when
        ' startIndex is outside the file, when an error occurs, and for any data source other than
        ' CSV or SQL.
        Dim length As Integer
        Dim localLineCount As Integer
        Dim strm As FileStream
        Dim bt As Integer

        Select Case pr_dataSource
            Case DataSource.CSV
                If (Not IsNothing(filename)) AndAlso IO.File.Exists(filename) Then
                    strm = Nothing
                    Try
                        ' FileShare.ReadWrite lets the file be opened while another process still
                        ' has it open for writing.
                        strm = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        If (Not strm Is Nothing) AndAlso (strm.Length >= 1) Then
                            If (startIndex >= 0) AndAlso (startIndex < strm.Length) Then
                                ' For CSV, startIndex is a byte offset into the file, not a line
                                ' number.
                                strm.Seek(startIndex, SeekOrigin.Begin) ' 1 Byte je Buchstabe
                                bt = strm.ReadByte()
                                ' Counts CR bytes as line ends until end of file or until maxCount
                                ' lines have been seen, so at most maxCount lines are counted.
                                Do While (bt > -1) AndAlso (localLineCount < maxCount)
                                    If bt = Asc(vbCr) Then ' 13 
                                        localLineCount = localLineCount + 1
                                    End If
                                    bt = strm.ReadByte()
                                Loop
                                ' The line count is divided by the canvas width and rounded up,
                                ' e.g. 1500 lines on a 600 pixel canvas gives 2.5, which becomes
                                ' 3.
                                length = CInt(Math.Ceiling(localLineCount / Me.pr_canvas.Width))
                            End If
                        End If
                    Catch ex As Exception
                        ' On an error the message box is shown and length keeps its starting value
                        ' of 0.
                        MsgBox("GetBlockSize():" & vbNewLine & ex.ToString(), MsgBoxStyle.Exclamation)
                    Finally
                        If (Not strm Is Nothing) Then
                            ' Closed in Finally so the file handle is released on both the normal
                            ' and the error path.
                            strm.Close()
                            strm = Nothing
                        End If
                    End Try
                End If
            Case DataSource.SQL
                ' The SQL path ignores filename. The catch order matters: FileNotFoundException
                ' derives from IOException, so it must come first to get its own log text; a
                ' ThreadAbortException is caught without a log entry and is rethrown by the
                ' runtime at the end of its catch block.
                Try
                    length = Me.GetBlockSizeSQL(maxCount, startIndex)
                Catch ex As FileNotFoundException
                    Call ModLOGGING.DB_Logging(GetErrorSourceString() & " GetBlockSize() ", "Missing Assembly: " & ex.Message)
                Catch ex As IO.IOException
                    Call ModLOGGING.DB_Logging(GetErrorSourceString() & " GetBlockSize() ", "Wrong Assembly-Version: " & ex.Message)
                Catch ex As ThreadAbortException
                Catch ex As Exception
                    Call ModLOGGING.DB_Logging(GetErrorSourceString() & " GetBlockSize() ", ex.Message)
                End Try
        End Select
        GetBlockSize = length
    End Function

    ''' <summary>
    ''' Returns True once the chosen file could be opened, even if it is empty or no line could be
    ''' used, and False when no file exists or an exception is thrown before that point.
    ''' </summary>
    Private Function LoadINI(Optional ByVal tableName As String = Nothing) As Boolean
        LoadINI = False
        Dim FS As IO.FileStream = Nothing
        Try
            Dim pn As Integer
            Dim fName As String = String.Empty
            Dim fpath As String = String.Empty
            ' Without a parent the picture number comes from ProtokollBildNummer; with one, the
            ' parent must be a frmRuntime or the cast throws and the load fails.
            If Parent Is Nothing Then
                pn = ProtokollBildNummer
            Else
                pn = CType(Parent, frmRuntime).BildIndex
            End If
            ' With picture 3, field 7 and table "Orders" the name is "DBREPORT_3_7_Orders.ini";
            ' without a table it is "DBREPORT_3_7.ini".
            If (Not (tableName Is Nothing)) AndAlso (Not tableName = String.Empty) Then
                fName = "DBREPORT_" & (pn).ToString & "_" & Feldnummer.ToString & "_" & tableName.Trim & ".ini"
            Else
                fName = "DBREPORT_" & (pn).ToString & "_" & Feldnummer.ToString & ".ini"
            End If
            If (Not ModGlobal.m_ProjectFolder Is Nothing) Then
                fpath = Path.Combine(ModGlobal.m_ProjectFolder, fName) 'Project_Path m_IniFile
            End If
            ' fpath starts as String.Empty, so when the project folder is not set it stays empty,
            ' File.Exists returns False and nothing is read.
            If (Not fpath Is Nothing) AndAlso (Not File.Exists(fpath)) Then
                fName = "DBREPORT_" & (pn).ToString & "_" & Feldnummer.ToString & "_" & "DEFAULT.ini"
                If (Not ModGlobal.m_ProjectFolder Is Nothing) Then
                    fpath = Path.Combine(ModGlobal.m_ProjectFolder, fName) 'Project_Path m_IniFile
                End If
            End If
            If (Not fpath Is Nothing) AndAlso (File.Exists(fpath)) Then
                ' Datei lesen
                FS = New FileStream(fpath, FileMode.Open, FileAccess.Read, FileShare.Read)
                If (Not FS Is Nothing) Then
                    If (FS.Length > 0) Then
                        Dim buffString As String = Nothing
                        ' A single Read fills a buffer sized to the whole file, so the file length
                        ' must fit in an Integer.
                        Dim buff() As Byte = New Byte(CInt(FS.Length - 1)) {}
                        Call FS.Read(buff, 0, CInt(FS.Length))
                        ' ASCII decoding turns any byte above 127 into "?", so non-ASCII
                        ' characters do not survive a save and load.
                        buffString = System.Text.Encoding.ASCII.GetString(buff, 0, buff.Length)
                        If (Not buffString Is Nothing) Then
                            ' Only CR separates lines, so a file that uses LF alone arrives as one
                            ' line.
                            Dim lines() As String = buffString.Split(vbCr)
                            If (Not lines Is Nothing) AndAlso (lines.Length > 0) Then
                                Dim sstr() As Char = New Char(0) {"="c}
                                Dim m As Integer

                                For m = 0 To lines.Length - 1
                                    If Not lines(m) Is Nothing Then
                                        ' The cut uses the last "//", so "Values=100 // count"
                                        ' becomes "Values=100" and "a//b//c" becomes "a//b".
                                        If lines(m).IndexOf("//", 0) >= 0 Then
                                            ' Cuts the line before its last "//" and trims the
                                            ' rest, so a leading LF is removed as well.
                                            buffString = lines(m).Substring(0, lines(m).LastIndexOf("//")).Trim
                                        Else
                                            buffString = lines(m).Trim
                                        End If

                                        If (Not buffString Is Nothing) AndAlso (Not buffString = String.Empty) Then
                                            ' A line such as "// x // y" is cut to "// x", which
                                            ' still starts with "//" and is skipped here; "// x"
                                            ' alone is cut to an empty string and skipped one
                                            ' check earlier.
                                            If (Not buffString.StartsWith("//")) Then
                                                ' "MenuLocation=120;40" splits into "MenuLocation"
                                                ' and "120;40"; a value that itself contains "="
                                                ' produces more than two parts, and ReadValue
                                                ' receives all of them.
                                                Dim vals() As String = buffString.Split(sstr)
                                                ReadValue(vals)
                                                vals = Nothing
                                            End If
                                        End If
                                        buffString = Nothing
                                    End If
                                Next
                                sstr = Nothing
                                LoadINI = False
                            End If
                            lines = Nothing
                        End If
                        buff = Nothing
                        buffString = Nothing
                    End If
                    ' Set after the stream was opened, so it also overrides the False assigned
                    ' after the line loop and applies to an empty file.
                    LoadINI = True
                End If
            End If
            fName = Nothing
            fpath = Nothing
        Catch ex As Exception

        Finally
            ' Exceptions are swallowed, so an error while reading or in ReadValue leaves the
            ' result False; Finally still closes the stream.
            If (Not FS Is Nothing) Then
                FS.Close()
                FS = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes the current settings as key=value lines, replacing the whole file. The picture number
    ''' comes from ModGlobal.fr rather than from Parent, and the table suffix is added only in
    ''' Database mode with a table set, giving the same name patterns LoadINI looks for.
    ''' </summary>
    Public Sub SaveINI()
        Dim FS As FileStream = Nothing
        Dim SW As StreamWriter = Nothing
        Try
            ' Nothing is written when the project folder is unset or does not exist on disk.
            If (Not ModGlobal.m_ProjectFolder Is Nothing) AndAlso (IO.Directory.Exists(ModGlobal.m_ProjectFolder)) Then
                Dim fName As String = String.Empty
                If (pr_mode = DBReportMode.Database) AndAlso (Not pr_DBConnection Is Nothing) AndAlso (Not pr_DBConnection.Table Is Nothing) Then
                    fName = "DBREPORT_" & (ModGlobal.fr.BildIndex).ToString & "_" & Feldnummer.ToString & "_" & pr_DBConnection.Table.Trim & ".ini"
                Else
                    fName = "DBREPORT_" & (ModGlobal.fr.BildIndex).ToString & "_" & Feldnummer.ToString & ".ini"
                End If
                Dim ini As String = Path.Combine(ModGlobal.m_ProjectFolder, fName) 'Project_Path m_IniFile
                ' FileMode.Create truncates an existing file, so every key not written below is
                ' gone afterwards.
                FS = New FileStream(ini, FileMode.Create, FileAccess.Write)
                ' ASCII encoding matches LoadINI's decoding; non-ASCII characters, e.g. in a file
                ' name, are written as "?".
                SW = New StreamWriter(FS, System.Text.Encoding.ASCII)

                If (pr_Scala_Ueberalles) Then
                    Call SW.WriteLine("ScaleAuto=1")
                Else
                    Call SW.WriteLine("ScaleAuto=0")
                End If

                If (pr_mode = DBReportMode.ByName) Then
                    ' LastFileName is written only in ByName mode.
                    Call SW.WriteLine("LastFileName=" & pr_dbName)
                End If

                ' Colors are stored as signed ARGB integers, e.g. opaque white is -1.
                Call SW.WriteLine("BackColor=" & pr_backcolor.ToArgb.ToString)
                Call SW.WriteLine("AxisColor=" & pr_axisColor.ToArgb.ToString)

                ' CByte(True) is 255, so these flags are written as 255 or 0, unlike ScaleAuto and
                ' LegendVisible, which are written as 1 or 0.
                Call SW.WriteLine("Automatic=" & CByte(pr_autoUpdate).ToString)
                Call SW.WriteLine("OffsetFirst=" & CByte(pr_offsetFirst).ToString)

                If (pr_mode = DBReportMode.VDF) Then
                    ' In VDF mode the marked column is stored as its key from pr_pvHashKeys, and
                    ' -1 is written when the keys are missing or the index is outside them; other
                    ' modes store the raw index.
                    If (Not (pr_pvHashKeys Is Nothing)) AndAlso (pr_xMarking >= 0) AndAlso (pr_pvHashKeys.Length > pr_xMarking) Then
                        Call SW.WriteLine("XMarking=" & pr_pvHashKeys(pr_xMarking))
                    Else
                        Call SW.WriteLine("XMarking=-1")
                    End If
                Else
                    Call SW.WriteLine("XMarking=" & pr_xMarking.ToString)
                End If

                Call SW.WriteLine("Values=" & pr_maxValuesVisible.ToString)
                ' Points are written as "X;Y", e.g. "MenuLocation=120;40".
                Call SW.WriteLine("MenuLocation=" & pr_menuLocation.X.ToString & ";" & pr_menuLocation.Y.ToString)
                Call SW.WriteLine("Grid=" & CByte(pr_showGrid).ToString)

                Call SW.WriteLine("Crosshairs=" & CByte(pr_crossHairVisible).ToString)
                Call SW.WriteLine("CrosshairTextOffset=" & pr_crossHairTextOffset.X & ";" & pr_crossHairTextOffset.Y)

                If (pr_LegendVisible) Then
                    Call SW.WriteLine("LegendVisible=1")
                Else
                    Call SW.WriteLine("LegendVisible=0")
                End If

                ' Widths 80, 120 and 60 give "TableColumnWidths=80;120;60"; the key is omitted
                ' when the list is Nothing or empty.
                If (Not pr_tableColumnWidths Is Nothing) AndAlso (pr_tableColumnWidths.Count > 0) Then
                    Dim sb As StringBuilder = New StringBuilder
                    Dim s As String = Nothing
                    Dim i As Integer
                    For i = 0 To pr_tableColumnWidths.Count - 1
                        sb.Append(pr_tableColumnWidths(i).ToString)
                        If i < pr_tableColumnWidths.Count - 1 Then
                            sb.Append(";")
                        End If
                    Next
                    s = sb.ToString
                    Call SW.WriteLine("TableColumnWidths=" & s)
                    sb = Nothing
                    s = Nothing
                End If

                ' Only the Diagram view maps to 0; every other view is stored as 1.
                Select Case pr_view
                    Case DBReportView.Diagram
                        Call SW.WriteLine("View=0")
                    Case Else
                        Call SW.WriteLine("View=1")
                End Select

                Dim k As Integer
                ' The ten channel slots follow the same rule as XMarking: VDF mode stores each
                ' channel's key or -1, other modes store the raw index. pr_displayValues must have
                ' at least ten entries.
                If (pr_mode = DBReportMode.VDF) Then
                    For k = 0 To 9
                        If (Not (pr_pvHashKeys Is Nothing)) AndAlso (pr_displayValues(k) >= 0) AndAlso (pr_pvHashKeys.Length > pr_displayValues(k)) Then
                            Call SW.WriteLine("LastCol_" & k.ToString & "=" & pr_pvHashKeys(pr_displayValues(k)))
                        Else
                            Call SW.WriteLine("LastCol_" & k.ToString & "=-1")
                        End If
                    Next
                Else
                    For k = 0 To 9
                        Call SW.WriteLine("LastCol_" & k.ToString & "=" & pr_displayValues(k).ToString)
                    Next
                End If

                For k = 0 To 9
                    ' Invariant culture keeps "." as decimal separator, e.g. 1.5 is written as
                    ' "1.5" even where the system culture would give "1,5".
                    Call SW.WriteLine("Offset_" & k.ToString & "=" & pr_offsets(k).ToString(CultureInfo.InvariantCulture.NumberFormat))
                Next

                For k = 0 To 9
                    Call SW.WriteLine("Faktor_" & k.ToString & "=" & pr_factors(k).ToString(CultureInfo.InvariantCulture.NumberFormat))
                Next

                For k = 0 To 9
                    Call SW.WriteLine("LineColor_" & k.ToString & "=" & pr_lineColors(k).ToArgb.ToString)
                Next

                For k = 0 To 9
                    ' Styles map to FilledArea 1, Box 2, Dot 3, and 0 for every other style.
                    Select Case pr_lineStyles(k)
                        Case DBReportLineStyle.FilledArea
                            Call SW.WriteLine("Style_" & k.ToString & "=1")
                        Case DBReportLineStyle.Box
                            Call SW.WriteLine("Style_" & k.ToString & "=2")
                        Case DBReportLineStyle.Dot
                            Call SW.WriteLine("Style_" & k.ToString & "=3")
                        Case Else
                            Call SW.WriteLine("Style_" & k.ToString & "=0")
                    End Select
                Next

                For k = 0 To 9
                    If (pr_lineModes(k)) Then
                        Call SW.WriteLine("Mode_" & k.ToString & "=1")
                    Else
                        Call SW.WriteLine("Mode_" & k.ToString & "=0")
                    End If
                Next
                ini = Nothing
                fName = Nothing
            End If
        Catch ex As Exception

        Finally
            ' Closing the StreamWriter flushes its buffer and closes the FileStream under it, so
            ' FS is only dereferenced. Because exceptions are swallowed, a failed write leaves
            ' whatever was written up to that point.
            If (Not SW Is Nothing) Then
                SW.Close()
                SW = Nothing
            End If
            If (Not FS Is Nothing) Then
                FS = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when count differs from the current value. A count of 0 or less means the window
    ''' follows the canvas width, so the canvas width is used as the visible count and
    ''' pr_maxTableRows is set to 0.
    ''' </summary>
    Public Shadows Sub SetMaxValuesVisible(ByVal count As Integer)
        If (count <> pr_maxValuesVisible) Then
            Dim visibleCount As Integer
            If (count > 0) Then
                visibleCount = count
                pr_maxTableRows = count
            Else
                visibleCount = Me.pr_canvas.Width
                pr_maxTableRows = 0
            End If
            Select Case Me.pr_dataSource
                Case DataSource.CSV
                    Dim b As Integer
                    ' When the window grows or switches to 0, the current read offset is lowered
                    ' to the offset GetReadOffset returns for visibleCount values with -1 as
                    ' start, so it never lies beyond that point; a smaller window keeps the
                    ' offset.
                    If count > pr_maxValuesVisible OrElse count = 0 Then
                        b = GetReadOffset(pr_filename, visibleCount, -1)
                        If Me.pr_readOffset > b Then
                            Me.pr_readOffset = b
                        End If
                    End If
                    pr_maxValuesVisible = count
                ' For SQL the record index plays the role of the read offset. On an exception
                ' pr_maxValuesVisible is not updated, but loading is still restarted below.
                Case DataSource.SQL
                    Try
                        If count > pr_maxValuesVisible OrElse count = 0 Then
                            Dim b As Integer = GetReadOffsetSQL(visibleCount, -1)
                            If Me.pr_recordIndex > b Then
                                Me.pr_recordIndex = b
                            End If
                        End If
                        pr_maxValuesVisible = count
                    Catch ex As FileNotFoundException
                        Call ModLOGGING.DB_Logging(GetErrorSourceString() & " SetMaxValuesVisible() ", "Missing Assembly: " & ex.Message)
                    Catch ex As IO.IOException
                        Call ModLOGGING.DB_Logging(GetErrorSourceString() & " SetMaxValuesVisible() ", "Wrong Assembly-Version: " & ex.Message)
                    Catch ex As ThreadAbortException
                    Catch ex As Exception
                        Call ModLOGGING.DB_Logging(GetErrorSourceString() & " SetMaxValuesVisible() ", ex.Message)
                    End Try
                Case DataSource.VDF
                    Dim b As Integer
                    If count > pr_maxValuesVisible OrElse count = 0 Then
                        b = GetReadOffsetVDF(visibleCount, -1)
                        If Me.pr_readOffset > b Then
                            Me.pr_readOffset = b
                        End If
                    End If
                    pr_maxValuesVisible = count
            End Select
            ' The running load is cancelled before the error flag is cleared and loading begins
            ' again, then LoadValues runs on a new background thread so the caller is not blocked;
            ' a background thread does not keep the process alive.
            Me.CancelLoading()
            Me._errorParsingValues = False
            Me.BeginLoading()

            Dim thread As System.Threading.Thread = New System.Threading.Thread(AddressOf LoadValues)
            thread.IsBackground = True
            thread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the given right is present. With a password required, the dialog is always
    ''' shown, and the user must be active, log in and hold the right. Without one, the dialog
    ''' appears only when the current user lacks the right. Each outcome except a cancelled dialog
    ''' or an inactive user gets a SysLog entry.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Berechtigung As Integer) As Boolean

        Dim Username As String = String.Empty
        Dim Passwort As String = String.Empty

        If BenutzerVerwaltung.PasswortNotwendig Then
            Username = BenutzerVerwaltung.Akt_Benutzer.Benutzername
            ' When no user is current, the dialog is pre-filled with the user at index 0.
            If Username Is Nothing OrElse Username = String.Empty Then Username = BenutzerVerwaltung(0).Benutzername
            Dim frmA As frmAlphaCode = New frmAlphaCode(Username, Passwort)
            Dim res As Windows.Forms.DialogResult = frmA.ShowDialog
            Username = frmA.Username
            Passwort = frmA.Passwort
            frmA.Dispose()
            frmA = Nothing
            If res <> Windows.Forms.DialogResult.OK Then
                Return False
            Else
                ' An inactive user is rejected without a log entry.
                If Not BenutzerVerwaltung.BenutzerAktiv(Username) Then
                    Return False
                End If
                If Not BenutzerVerwaltung.Anmelden(Username, Passwort) Then
                    Call SysLog(ModLOGGING.LOG_IDENTS.ILLEGAL_LOGIN_ATTEMPT, "", 0, 0, "", "", "", Username)
                    Return False
                Else
                    ' The right is checked only after Anmelden succeeds; a failure here logs
                    ' INVALID_RIGHTS, while the path without a password requirement logs
                    ' INVALID_RIGHTS_RELOGIN.
                    If Not BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) Then
                        Call SysLog(ModLOGGING.LOG_IDENTS.INVALID_RIGHTS, "", 0, 0, "", "", "", Username)
                        Return False
                    Else
                        Call SysLog(ModLOGGING.LOG_IDENTS.VALID_LOGIN, "", 0, 0, "", "", "", Username)
                    End If
                    ' The login time is stored only on this path and only when
                    ' glbSaveUserLoginTime is positive.
                    If glbSaveUserLoginTime > 0 Then
                        BenutzerVerwaltung.SaveUserLogin(1, CInt(glbSaveUserLoginTime))
                    End If
                End If
            End If
        Else
            ' When the current user already holds the right, no dialog is shown and the function
            ' returns True directly.
            If Not BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) Then
                Dim frmA As frmAlphaCode = New frmAlphaCode(BenutzerVerwaltung.Akt_Benutzer.Benutzername, Passwort)
                Dim res As Windows.Forms.DialogResult = frmA.ShowDialog
                Username = frmA.Username
                Passwort = frmA.Passwort
                frmA.Dispose()
                frmA = Nothing
                If res <> Windows.Forms.DialogResult.OK Then
                    Return False
                Else
                    If Not BenutzerVerwaltung.Anmelden(Username, Passwort) Then
                        Call SysLog(ModLOGGING.LOG_IDENTS.ILLEGAL_LOGIN_ATTEMPT, "", 0, 0, "", "", "", Username)
                        Return False
                    Else
                        If Not BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) Then
                            Call SysLog(ModLOGGING.LOG_IDENTS.INVALID_RIGHTS_RELOGIN, "", 0, 0, "", "", "", Username)
                            Return False
                        Else
                            Call SysLog(ModLOGGING.LOG_IDENTS.VALID_LOGIN, "", 0, 0, "", "", "", Username)
                        End If
                    End If
                End If
            End If
        End If

        Username = Nothing
        Passwort = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Groups the ten display channels by their scale field number. For each channel with a valid
    ''' value index, a scale field of 0 or more and at least one value, it picks one value, applies
    ''' factor and offset, and adds it to that scale's group with the channel color and a min/max
    ''' range. The groups are then pushed to every Skala with the same Feldnummer.
    ''' </summary>
    Public Sub UpdateScaleFields()
        Dim feldNr As List(Of Integer) = New List(Of Integer)
        Dim values As List(Of List(Of Single)) = New List(Of List(Of Single))
        Dim colors As List(Of List(Of Color)) = New List(Of List(Of Color))
        Dim minValuesList As List(Of Single) = New List(Of Single)
        Dim maxValuesList As List(Of Single) = New List(Of Single)
        Try
            Dim liste As ArrayList
            ' Without a parent and without a list, the scales and X axis are left untouched, but
            ' the update is still marked as done.
            If Parent Is Nothing Then
                If m_SkalaFeldListe Is Nothing Then
                    pr_scaleFieldsUpdated = True
                    Exit Sub
                Else
                    liste = m_SkalaFeldListe
                End If
            Else
                liste = CType(Parent, frmRuntime).SkalaFeldListe
            End If
            Dim index As Integer
            For index = 0 To 9
                Try
                    Dim valueIndex As Integer = Me.pr_displayValues(index)
                    ' Channels with a value index below 0 or at or above MAX_ABSOLUT are skipped.
                    If valueIndex >= 0 AndAlso valueIndex < MAX_ABSOLUT Then
                        If Me.pr_ScaleFieldsNr(index) >= 0 Then
                            Dim scaleIndex As Integer = Me.pr_ScaleFieldsNr(index)
                            Dim lineValues As ThreadSafeList(Of Single) = Me.pr_values(valueIndex)
                            If Not lineValues Is Nothing AndAlso lineValues.Count > 0 Then
                                Dim value As Single
                                Dim lastValue As Single = 0.0
                                Dim mIndex As Integer

                                ' When zoomed, the value at the right zoom border is shown, e.g.
                                ' 1000 values with pr_zoomRightBorder 0.5 give index 500. In the
                                ' automatic window with fewer values than canvas pixels, the
                                ' border is measured on the canvas width instead, e.g. width 800
                                ' gives index 400, clamped to the last value.
                                If _zoomMode <> ZoomMode.NoZoom Then
                                    If pr_maxValuesVisible = 0 AndAlso (_dateRangeSelected = False) AndAlso pr_zoomCount <= 1 AndAlso Me.GetMaxValueCount() < pr_canvas.Width Then
                                        mIndex = Math.Min(lineValues.Count - 1, CInt(Math.Ceiling(Me.pr_canvas.Width * Me.pr_zoomRightBorder)))
                                    Else
                                        mIndex = Math.Min(lineValues.Count - 1, CInt(Math.Ceiling(lineValues.Count * Me.pr_zoomRightBorder)))
                                    End If
                                    ' A negative index, e.g. from a negative border, falls back to
                                    ' the last value.
                                    If mIndex >= 0 AndAlso mIndex < lineValues.Count Then
                                        value = lineValues(mIndex)
                                    Else
                                        value = lineValues(lineValues.Count - 1)
                                    End If
                                Else
                                    value = lineValues(lineValues.Count - 1)
                                End If

                                ' Skipped when the factor is 1 and the offset 0. With value 10,
                                ' offset 2 and factor 3, offset-first gives (10+2)*3 = 36,
                                ' otherwise 10*3+2 = 32; the same rule is applied to min and max
                                ' below.
                                If (pr_factors(index) <> 1.0) OrElse (pr_offsets(index) <> 0.0) Then
                                    Try
                                        If (pr_offsetFirst) Then
                                            value = (value + pr_offsets(index)) * pr_factors(index)
                                        Else
                                            value = (value * pr_factors(index)) + pr_offsets(index)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If

                                Dim sfIndex As Integer = -1
                                sfIndex = feldNr.IndexOf(scaleIndex)
                                ' The lists feldNr, values, colors, minValuesList and
                                ' maxValuesList share one index per scale field, so a later
                                ' channel on the same scale appends its value and color there and
                                ' can only widen that group's range.
                                If sfIndex >= 0 Then
                                    If values.Count > sfIndex Then
                                        If values(sfIndex) Is Nothing Then
                                            values(sfIndex) = New List(Of Single)
                                        End If
                                        values(sfIndex).Add(value)
                                        If colors(sfIndex) Is Nothing Then
                                            colors(sfIndex) = New List(Of Color)
                                        End If
                                        colors(sfIndex).Add(pr_lineColors(index))
                                        Dim min As Single = pr_minValues(valueIndex)
                                        If (pr_factors(index) <> 1.0) OrElse (pr_offsets(index) <> 0.0) Then
                                            Try
                                                If (pr_offsetFirst) Then
                                                    min = (min + pr_offsets(index)) * pr_factors(index)
                                                Else
                                                    min = (min * pr_factors(index)) + pr_offsets(index)
                                                End If
                                            Catch ex As Exception
                                                min = 0.0
                                            End Try
                                        End If
                                        If min < minValuesList(sfIndex) Then
                                            minValuesList(sfIndex) = min
                                        End If

                                        Dim max As Single = pr_maxValues(valueIndex)
                                        If (pr_factors(index) <> 1.0) OrElse (pr_offsets(index) <> 0.0) Then
                                            Try
                                                If (pr_offsetFirst) Then
                                                    max = (max + pr_offsets(index)) * pr_factors(index)
                                                Else
                                                    max = (max * pr_factors(index)) + pr_offsets(index)
                                                End If
                                            Catch ex As Exception
                                                max = 0.0
                                            End Try
                                        End If
                                        If max > maxValuesList(sfIndex) Then
                                            maxValuesList(sfIndex) = max
                                        End If
                                    End If
                                Else
                                    ' The first channel for a scale field opens a new entry in all
                                    ' five parallel lists at the same position.
                                    feldNr.Add(scaleIndex)
                                    values.Add(New List(Of Single))
                                    values(values.Count - 1).Add(value)
                                    colors.Add(New List(Of Color))
                                    colors(colors.Count - 1).Add(pr_lineColors(index))
                                    ' With pr_Scala_Ueberalles the group's range starts from
                                    ' GetMinValue and GetMaxValue instead of the channel's own
                                    ' transformed range.
                                    If Me.pr_Scala_Ueberalles Then
                                        minValuesList.Add(GetMinValue())
                                        maxValuesList.Add(GetMaxValue())
                                    Else
                                        Dim min As Single = pr_minValues(valueIndex)
                                        If (pr_factors(index) <> 1.0) OrElse (pr_offsets(index) <> 0.0) Then
                                            Try
                                                If (pr_offsetFirst) Then
                                                    min = (min + pr_offsets(index)) * pr_factors(index)
                                                Else
                                                    min = (min * pr_factors(index)) + pr_offsets(index)
                                                End If
                                            Catch ex As Exception
                                                min = 0.0
                                            End Try
                                        End If
                                        minValuesList.Add(min)

                                        Dim max As Single = pr_maxValues(valueIndex)
                                        If (pr_factors(index) <> 1.0) OrElse (pr_offsets(index) <> 0.0) Then
                                            Try
                                                If (pr_offsetFirst) Then
                                                    max = (max + pr_offsets(index)) * pr_factors(index)
                                                Else
                                                    max = (max * pr_factors(index)) + pr_offsets(index)
                                                End If
                                            Catch ex As Exception
                                                max = 0.0
                                            End Try
                                        End If
                                        maxValuesList.Add(max)
                                    End If
                                End If
                            End If
                            lineValues = Nothing
                        End If
                    End If
                Catch ex As Exception
                    ' An error in one channel shows a message box and the loop continues with the
                    ' next channel.
                    MsgBox("UpdateScaleFields():" & vbNewLine & ex.ToString())
                End Try
            Next

            ' Each group is pushed to every Skala in the list whose Feldnummer matches, so one
            ' scale field number can drive several Skala objects.
            If feldNr.Count > 0 Then
                If Not liste Is Nothing AndAlso liste.Count > 0 Then
                    For index = 0 To feldNr.Count - 1
                        Dim scaleIndex As Integer = feldNr(index)
                        For i As Integer = 0 To liste.Count - 1
                            Dim o As Object = liste.Item(i)
                            If Not o Is Nothing AndAlso TypeOf (o) Is Skala Then
                                Dim skala As Skala = o
                                If skala.Feldnummer = scaleIndex Then
                                    If values.Count > index Then
                                        skala.SetCurrentValues(values(index))
                                        skala.SetMarkerColors(colors(index))
                                        ' pr_ForceMinMax forces min and max once: it is cleared
                                        ' after the first matching Skala, so later ones use the
                                        ' rule below, where the range is forced only while
                                        ' pr_autoUpdate is off.
                                        If Me.pr_ForceMinMax Then
                                            skala.SetMin(minValuesList(index), True)
                                            skala.SetMax(maxValuesList(index), True)
                                            pr_ForceMinMax = False
                                        Else
                                            skala.SetMin(minValuesList(index), Not Me.pr_autoUpdate)
                                            skala.SetMax(maxValuesList(index), Not Me.pr_autoUpdate)
                                        End If
                                    End If
                                End If
                                skala = Nothing
                            End If
                            o = Nothing
                        Next
                    Next
                End If
            End If
            feldNr = Nothing
            values = Nothing
            colors = Nothing
            minValuesList = Nothing
            maxValuesList = Nothing

            ' The flag is set only after the X axis was updated; an exception in this outer block
            ' leaves it unchanged.
            UpdateXAxis()

            pr_scaleFieldsUpdated = True
        Catch ex As Exception
            MsgBox("UpdateScaleFields():" & vbNewLine & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Holds the scale field list that UpdateScaleFields uses when the control has no parent.
    ''' </summary>
    Public Overloads Property SkalaFeldListe() As ArrayList
        Get
            Return m_SkalaFeldListe
        End Get
        Set(ByVal Value As ArrayList)
            m_SkalaFeldListe = Value
        End Set
    End Property

End Class
