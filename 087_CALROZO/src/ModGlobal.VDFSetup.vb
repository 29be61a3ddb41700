' Loads the project's variable table VDF from files in the project folder and keeps the
' per-channel job lists in step with it. LoadVDF_Setup reads the global names and the binary
' VDF.bin into every VDF(GR, PV) entry. It creates ht_ARRAY buffers for array-typed entries and
' queues a job in kAuftraegeAll and kAuftraege of each coupled channel. UpdateVDF_Setup rereads
' VDF.bin for all entries, one group or one entry, and calls ClearAuftrag and UpdateAuftrag to
' move or re-queue jobs when settings change. Other routines copy INI files to the application
' folder, read channel alias names and shut the runtime down by ending channels and saving VDF.
' The channel job lists must exist before either loader runs, since both add to them by channel
' index.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.SqlClient
Imports Utility
Imports System.Text
Imports System.Collections
Imports FirebirdSql.Data.FirebirdClient
Imports Schnittstellen
Partial Public Module ModGlobal

    ' Sprachenvariable für Strings außerhalb der Windowsformulare

    ' hier werden alle Baugruppen, Kanäle und Projektrelevanten Daten gespeichert

    ' Variablen relevante Variablen werden hier gespeichert

    ' für jeden konfigurierten Kanal wird hier ein struc angelegt


    ' hier wird beim Start des Programms die Startverzögerung aufgezeichnet


    ' alle anstehenden Aufträge der Kanäle
    ' alle aktiven Aufträge der Kanäle

    Private Sub load_ChannelAliasName()
        ' Reads ChannelsAlias.txt, where each line has the form "number:name", into
        ' Projekt.Channel_Alias_Names; only numbers 0 to 18 are stored, and 19 to 255 are read but
        ' dropped. For example "3:Tank" sets entry 3 to "Tank", and "4:A:B" sets entry 4 to "A:B"
        ' because only the first colon splits. Any exception, such as a non-numeric prefix, ends
        ' the read and keeps the names stored so far.
        Try
            Dim sLine As String
            Dim iTmp As Integer
            Dim sFile As String = System.IO.Path.Combine(m_ProjectFolder, "ChannelsAlias.txt")
            If System.IO.File.Exists(sFile) Then
                Dim sr As StreamReader
                ' A file that IsUniCode detects as Unicode is read as UTF-16; any other is read
                ' with the system default code page.
                If IsUniCode(sFile) Then
                    sr = New StreamReader(sFile, System.Text.Encoding.Unicode)
                Else
                    sr = New StreamReader(sFile, System.Text.Encoding.Default)
                End If

                Try
                ' Seeding with a blank lets the loop start. It stops at the first empty line or at
                ' end of file, because ReadLine then returns Nothing, which Visual Basic compares
                ' equal to "". Lines of only spaces are skipped without ending the loop.
                sLine = " "
                While sLine <> ""
                    sLine = sr.ReadLine
                    If Trim(sLine) <> "" Then
                        Dim posi As Integer = InStr(1, sLine, ":")
                        If posi > 0 Then
                            ' Convert.ToInt16 throws on a prefix that is not a number, which jumps
                            ' to the outer Catch after the Finally has closed the reader.
                            iTmp = Convert.ToInt16(Left(sLine, posi - 1))
                            sLine = Right(sLine, sLine.Length - posi)
                            If iTmp > -1 And iTmp < 256 Then
                                If iTmp > 18 Then
                                Else
                                    Projekt.Channel_Alias_Names(iTmp) = sLine
                                End If
                            End If
                        End If
                    End If
                End While
                Finally
                    ' Closing in Finally releases the file even when a line fails to parse.
                    sr.Close()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Copies each *.INI file of the project folder into the application folder, skipping names
    ''' that contain DBREPORT, DBKopf or LOGVIEW. Destination paths are built with String.Concat, so
    ''' m_appPath must already end with a path separator. An empty or missing project folder does
    ''' nothing.
    ''' </summary>
    Public Sub CopyINI()
        Dim d As DirectoryInfo
        Dim f As FileInfo
        Dim fil() As FileInfo
        Try
            If m_ProjectFolder.Length = 0 Then Exit Sub
            If Not Directory.Exists(m_ProjectFolder) Then Exit Sub
            d = New DirectoryInfo(m_ProjectFolder)
            fil = d.GetFiles("*.INI")
            For Each f In fil
                If InStr(f.Name, "DBREPORT") = 0 AndAlso InStr(f.Name, "DBKopf") = 0 AndAlso
                    InStr(f.Name, "LOGVIEW") = 0 Then
                    Try
                        ' File.Copy without overwrite throws when the target exists, so an older
                        ' copy is deleted first. Errors for one file are caught here so the
                        ' remaining files are still copied.
                        If File.Exists(String.Concat(m_appPath, f.Name)) Then
                            File.Delete(String.Concat(m_appPath, f.Name))
                        End If
                        File.Copy(f.FullName, String.Concat(m_appPath, f.Name))
                    Catch ex As Exception
                        Dim tmp As String = ex.ToString
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills every VDF(GR, PV) entry from VDF.bin, laid out as consecutive 3840-byte blocks with
    ''' one block per group, and queues channel jobs for coupled entries. Paths are built by plain
    ''' concatenation, so m_ProjectFolder must end with a separator. On any exception it shows the
    ''' group and entry being read and rethrows.
    ''' </summary>
    Sub LoadVDF_Setup()
        Dim text_File As String = m_ProjectFolder & "VDF_Glo.txt"
        Dim VDF_Globalnamen As String = m_ProjectFolder & "VDF_Globalnamen.txt"
        Dim VDF_File As String = m_ProjectFolder & "VDF.bin"
        Dim L As Integer
        Dim GR As Short
        Dim LenTotal As Integer, GRmax As Int16 = 8, PV As Int16
        Dim t1, t2 As Integer
        Try
            Dim Text As StreamReader
            Dim tmpKopplung As Int16
            Dim bFirst As Boolean = True
            ' Global names come from VDF_Globalnamen.txt when present. Otherwise VDF_Glo.txt is
            ' read as one name per line, group by group, for 8 groups of ScriptAnzahlMax + 1
            ' entries. A short file leaves the remaining names Nothing, and read errors are
            ' ignored.
            If File.Exists(VDF_Globalnamen) Then
                LoadGlobalNametext(VDF_Globalnamen)
            Else
                If File.Exists(text_File) Then
                    Try
                        Text = New StreamReader(text_File)
                        GRmax = 8
                        For GR = 0 To GRmax - 1
                            For PV = 0 To ScriptAnzahlMax
                                VDF(GR, PV).GlobalName = Text.ReadLine
                            Next
                        Next
                        Text.Close()
                    Catch ex As Exception
                        Dim t4 As String = ex.ToString
                    End Try
                End If
            End If

            If File.Exists(VDF_File) Then

                Dim VDF_FileStream As FileStream
                Dim VDF_FileRead As BinaryReader

                VDF_FileStream = New FileStream(VDF_File, FileMode.Open, FileAccess.Read)
                Dim VDF_FileRead_B() As Byte
                ReDim VDF_FileRead_B(2)
                ' The group count is the file length divided by 3840, rounded by CShort; a
                ' 30720-byte file gives 8 groups. The whole file is read into Bin_Daten at once
                ' and parsed from memory.
                LenTotal = CInt(VDF_FileStream.Length)
                GRmax = CShort(LenTotal / 3840)
                Dim Bin_Daten(LenTotal) As Byte
                VDF_FileStream.Read(Bin_Daten, 0, LenTotal)
                VDF_FileStream.Close()
                t1 = System.Environment.TickCount

                For GR = 0 To GRmax - 1
                    L = GR * 6912 + 3840
                    ' L, the value used below, is the start of this group's block, GR * 3840; for
                    ' GR = 2 it is 7680.
                    L = GR * 3840
                    ' autoanzahl counts how many following entries of this group are still covered
                    ' by the last queued non-array entry; it restarts at 0 for every group.
                    Dim autoanzahl As Int16 = 0
                    For PV = 0 To ScriptAnzahlMax
                        With VDF(GR, PV)
                            .PV = PV
                            .GR = GR
                            ' Within a block, one-byte fields sit in 256-byte rows indexed by PV,
                            ' and two-byte fields in 512-byte rows indexed by PV * 2, each pair
                            ' joined by B2I. For GR = 1, PV = 5 (L = 3840), VariablenTyp is byte
                            ' 3845, Kopplung byte 4101 and StationsNR byte 4357, and Offset comes
                            ' from bytes 4874 and 4875.
                            .VariablenTyp = Bin_Daten(PV + L)
                            .Kopplung = Bin_Daten(PV + 256 + L)
                            .StationsNR = Bin_Daten(PV + 512 + L)
                            .DatenBereich = B2I(Bin_Daten(PV + 768 + L),
                                                Bin_Daten((PV * 2) + 2816 + L + 1))
                            .Offset = B2I(Bin_Daten((PV * 2) + 1024 + L),
                                          Bin_Daten((PV * 2) + 1024 + L + 1))

                            ' Types 8, 9 and 12 to 18 are arrays: Anzahl is a two-byte value from
                            ' row 3328, and a buffer keyed by three-digit group and entry numbers
                            ' is put in ht_ARRAY, for example key "002017" for GR 2, PV 17. Other
                            ' types take a one-byte Anzahl from row 1536.
                            Select Case .VariablenTyp
                                Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                                    .Anzahl = B2I(Bin_Daten((PV * 2) + 3328 + L),
                                                  Bin_Daten((PV * 2) + 1 + 3328 + L))
                                    Dim KeyIn As String = Format$(GR, "000") & Format$(PV, "000")
                                    ' Removing any earlier buffer first lets the Add below store a
                                    ' fresh one for the same key.
                                    If ht_ARRAY.ContainsKey(KeyIn) Then
                                        ht_ARRAY.Remove(KeyIn)
                                    End If
                                    Dim ht_ARRAY_Content As ht_ARRAY_Content_Structure = New ht_ARRAY_Content_Structure
                                    ht_ARRAY_Content.GR = GR
                                    ht_ARRAY_Content.PV = PV
                                    ' The buffer holds Anzahl + 1 elements, so Anzahl is the
                                    ' highest index: Anzahl 9 gives indices 0 to 9.
                                    ht_ARRAY_Content.Anzahl = .Anzahl + 1
                                    ht_ARRAY_Content.Offset = .Offset
                                    ht_ARRAY_Content.Gelesen = 0
                                    ht_ARRAY_Content.Timestamp = Now
                                    ' Integer buffers serve types 8, 9 and 12 to 14, Double
                                    ' buffers 15 and 18, Int64 buffers 17 and String buffers 16;
                                    ' only the matching array is allocated.
                                    Select Case .VariablenTyp
                                        Case 8, 9, 12, 13, 14
                                            ReDim ht_ARRAY_Content.INT_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                        Case 15, 18
                                            ReDim ht_ARRAY_Content.DOUBLE_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                        Case 17
                                            ReDim ht_ARRAY_Content.INT64_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                        Case 16
                                            ReDim ht_ARRAY_Content.STRING_Array(ht_ARRAY_Content.Anzahl - 1)
                                    End Select
                                    ht_ARRAY.Add(KeyIn, ht_ARRAY_Content)
                                Case Else
                                    .Anzahl = Bin_Daten(PV + 1024 + 512 + L)
                            End Select


                            .Modus = Bin_Daten(PV + 1792 + L)
                            .Intervall = Bin_Daten(PV + 2048 + L)

                            .Vorgabe = B2I(Bin_Daten((PV * 2) + 2304 + L),
                                           Bin_Daten((PV * 2) + 1 + 2304 + L))
                            ' The current value starts at the two-byte default read from row 2304.
                            .Wert = .Vorgabe

                            ' Kopplung is a 1-based channel number, so channel n uses index n - 1
                            ' in Kanal_Info and the job lists. Couplings 9 to 14 are accepted as
                            ' they are; any other needs a nonzero entry in Projekt.Kanal(n - 1,
                            ' 0). Zero and values above MaxKanäle are never queued.
                            If .Kopplung > 0 And .Kopplung <= MaxKanäle Then
                                Dim KopplungOK As Boolean = False
                                Select Case .Kopplung
                                    Case 9, 10, 11, 12, 13, 14
                                        KopplungOK = True
                                    Case Else
                                        If Projekt.Kanal(.Kopplung - 1, 0) > 0 Then KopplungOK = True
                                End Select
                                If KopplungOK Then
                                    ' A non-array entry with Anzahl n is queued and then covers
                                    ' the next n accepted entries of the group, which get no job
                                    ' of their own. For example PV 10 with Anzahl 3 is queued, PV
                                    ' 11 to 13 only count autoanzahl down to 0, and PV 14 is
                                    ' queued again. Array entries set the count to 0, so the next
                                    ' entry is queued.
                                    If autoanzahl <= 0 Then
                                        Select Case VDF(GR, PV).VariablenTyp
                                            Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                                                autoanzahl = 0
                                            Case Else
                                                autoanzahl = .Anzahl
                                        End Select
                                        Kanal_Info(.Kopplung - 1).AnzahlAufträge += 1
                                        Dim tmpAuftrag As New kAuftraege_Struct
                                        tmpAuftrag.GR = GR
                                        tmpAuftrag.PV = PV
                                        tmpAuftrag.Wurdeaufgerufen = False
                                        ' Every queued entry is listed in kAuftraegeAll. Only the
                                        ' modes below also put it in kAuftraege, so mode 4 and any
                                        ' unlisted mode stay in kAuftraegeAll only.
                                        kAuftraegeAll(.Kopplung - 1).Add(tmpAuftrag)
                                        Select Case .Modus
                                            Case 0, 1, 2, 5   ' einfach so, ggf. nach Intervall
                                                kAuftraege(.Kopplung - 1).Add(tmpAuftrag)
                                            Case 3   ' wenn Daten empfangen werden
                                                kAuftraege(.Kopplung - 1).Add(tmpAuftrag)
                                                ' A mode 3 entry gets an integer buffer if none
                                                ' exists yet, and its type is then set to 8 to match
                                                ' that buffer; an existing buffer is left as it is.
                                                Dim TempPVstr As String = Format$(GR, "000") & Format$(PV, "000")
                                                Dim ht_ARRAY_Content As ht_ARRAY_Content_Structure
                                                If ht_ARRAY.ContainsKey(TempPVstr) Then
                                                Else
                                                    ht_ARRAY_Content = New ht_ARRAY_Content_Structure
                                                    ht_ARRAY_Content.GR = GR
                                                    ht_ARRAY_Content.PV = PV
                                                    ht_ARRAY_Content.Anzahl = .Anzahl + 1
                                                    ht_ARRAY_Content.Offset = .Offset
                                                    ht_ARRAY_Content.Gelesen = 0
                                                    ReDim ht_ARRAY_Content.INT_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                    ht_ARRAY.Add(TempPVstr, ht_ARRAY_Content)
                                                    .VariablenTyp = 8
                                                End If
                                            Case 7, 8   ' wenn eine fremde Variable angesprochen wird
                                                ' Modes 7 and 8 enter kAuftraege already marked as
                                                ' called.
                                                tmpAuftrag.Wurdeaufgerufen = True
                                                kAuftraege(.Kopplung - 1).Add(tmpAuftrag)
                                            Case 4   ' mach nix also niemals
                                        End Select
                                    Else
                                        autoanzahl = autoanzahl - 1
                                    End If
                                    ' The channel is marked active for every accepted entry,
                                    ' including those covered by autoanzahl.
                                    Kanal_Info(.Kopplung - 1).Aktiv = True
                                End If
                            End If
                        End With
                    Next
                Next

                t2 = System.Environment.TickCount
            Else
                ' Without VDF.bin nothing is loaded; the message shows both the binary and the
                ' text file path.
                MsgBox(sLocale(13) & " " & sLocale(27) & vbNewLine & VDF_File & vbNewLine & text_File)
            End If
        Catch ex As Exception
            ' GR and PV show where parsing stopped before the exception is passed on to the
            ' caller.
            MsgBox("error loading VDF!" & vbCrLf & GR.ToString & "/" & PV.ToString & vbCrLf & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rereads VDF.bin and applies it to all entries, one group or one entry. With sGR = -1 every
    ''' entry is updated whatever sPV is; with sGR set and sPV = -1 the whole group; with both set
    ''' only VDF(sGR, sPV). For example UpdateVDF_Setup(2, 17) touches only group 2, entry 17. The
    ''' byte layout is the same as in LoadVDF_Setup, and Änderung records whether a field of the
    ''' current entry changed.
    ''' </summary>
    Sub UpdateVDF_Setup(Optional ByVal sGR As Integer = -1, Optional ByVal sPV As Integer = -1)
        Dim text_File As String = m_ProjectFolder & "VDF_Glo.txt"
        Dim VDF_Globalnamen As String = m_ProjectFolder & "VDF_Globalnamen.txt"
        Dim VDF_File As String = m_ProjectFolder & "VDF.bin"
        Dim L As Integer
        Dim GR As Short
        Dim LenTotal As Integer, GRmax As Int16 = 8, PV As Int16
        Dim t1, t2 As Integer
        Dim bupdatehier As Boolean = False
        If sGR = -1 AndAlso sPV = -1 Then bupdatehier = True
        Dim autoanzahl As Int16 = 0
        Dim KopplungOK As Boolean = False
        Dim Änderung As Boolean = False
        Try
            Dim tmpKopplung As Int16
            Dim bFirst As Boolean = True
            If File.Exists(VDF_File) Then
                Dim Bin_Daten As Byte()
                Dim VDF_FileStream As FileStream
                Dim VDF_FileRead As BinaryReader
                VDF_FileStream = New FileStream(VDF_File, FileMode.Open, FileAccess.Read)
                Dim VDF_FileRead_B() As Byte
                ReDim VDF_FileRead_B(2)
                LenTotal = CInt(VDF_FileStream.Length)
                GRmax = CShort(LenTotal / 3840)
                ReDim Bin_Daten(LenTotal)
                VDF_FileStream.Read(Bin_Daten, 0, LenTotal)
                VDF_FileStream.Close()
                t1 = System.Environment.TickCount
                For GR = 0 To GRmax - 1
                    L = GR * 6912 + 3840
                    L = GR * 3840
                    ' autoanzahl restarts per group as in LoadVDF_Setup, but it only advances for
                    ' entries selected by the filter.
                    autoanzahl = 0
                    For PV = 0 To ScriptAnzahlMax
                        If sGR = -1 AndAlso sPV = -1 Then
                            bupdatehier = True
                        Else
                            bupdatehier = False
                            If sGR = -1 Then
                                bupdatehier = True
                            Else
                                If sGR = GR Then
                                    If sPV = PV OrElse sPV = -1 Then bupdatehier = True
                                End If
                            End If
                        End If
                        If bupdatehier = False Then
                        End If
                        If bupdatehier Then
                            Änderung = False
                            Dim myGR As Integer = GR
                            Dim myPV As Integer = PV
                            With VDF(myGR, myPV)
                                .PV = PV
                                .GR = GR
                                ' Each field is compared with the stored value and written only
                                ' when it differs, which sets Änderung.
                                Dim tmp As Integer = Bin_Daten(PV + L)
                                If .VariablenTyp <> tmp Then
                                    .VariablenTyp = CByte(tmp)
                                    Änderung = True
                                End If
                                ' A changed coupling must clear the old jobs before .Kopplung is
                                ' overwritten, because ClearAuftrag finds the channel through
                                ' VDF(GR, PV).Kopplung and would otherwise search the new channel.
                                ' Moving from 0 to a channel clears nothing, since a coupling of 0
                                ' holds no jobs.
                                tmp = Bin_Daten(PV + 256 + L)
                                If .Kopplung <> tmp Then
                                    If tmp = 0 AndAlso .Kopplung > 0 Then
                                        ClearAuftrag(GR, PV)
                                    End If
                                    If tmp > 0 AndAlso .Kopplung > 0 Then
                                        If tmp <> .Kopplung Then ClearAuftrag(GR, PV)
                                    End If
                                    .Kopplung = CByte(tmp)
                                    Änderung = True
                                End If

                                tmp = Bin_Daten(PV + 512 + L)
                                If tmp <> .StationsNR Then
                                    .StationsNR = CByte(tmp)
                                    Änderung = True
                                End If
                                tmp = B2I(Bin_Daten(PV + 768 + L),
                                           Bin_Daten((PV * 2) + 2816 + L + 1))
                                If tmp <> .DatenBereich Then
                                    .DatenBereich = CShort(tmp)
                                    Änderung = True
                                End If
                                tmp = B2I(Bin_Daten((PV * 2) + 1024 + L),
                                          Bin_Daten((PV * 2) + 1024 + L + 1))
                                If tmp <> .Offset Then
                                    .Offset = CShort(tmp)
                                    Änderung = True
                                End If

                                ' For array types a changed Anzahl counts as a change; for other
                                ' types the one-byte Anzahl from row 1536 is taken without setting
                                ' Änderung.
                                Select Case .VariablenTyp
                                    Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                                        tmp = B2I(Bin_Daten((PV * 2) + 3328 + L),
                                                  Bin_Daten((PV * 2) + 1 + 3328 + L))
                                        If tmp <> .Anzahl Then
                                            .Anzahl = CShort(tmp)
                                            Änderung = True
                                        End If

                                        Dim KeyIn As String = Format$(GR, "000") & Format$(PV, "000")

                                        ' The buffer is changed under a lock on ht_ARRAY so code
                                        ' that locks the same table does not see it half resized.
                                        SyncLock ht_ARRAY
                                            If ht_ARRAY.ContainsKey(KeyIn) Then
                                                Dim ht_ARRAY_Content As New ht_ARRAY_Content_Structure
                                                ht_ARRAY_Content = ht_ARRAY.Item(KeyIn)
                                                ' An existing buffer is resized with Preserve to
                                                ' Anzahl + 1 elements, keeping values up to the new
                                                ' length, and the content is then stored back under
                                                ' the same key.
                                                ht_ARRAY_Content.Offset = VDF(myGR, myPV).Offset
                                                ht_ARRAY_Content.Anzahl = VDF(myGR, myPV).Anzahl + 1
                                                ht_ARRAY_Content.Gelesen = 0
                                                ht_ARRAY_Content.Timestamp = Now
                                                If ht_ARRAY_Content.Anzahl <> VDF(myGR, myPV).Anzahl Then
                                                    Select Case .VariablenTyp
                                                        Case 8, 9, 12, 13, 14
                                                            ReDim Preserve ht_ARRAY_Content.INT_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                        Case 15, 18
                                                            ReDim Preserve ht_ARRAY_Content.DOUBLE_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                        Case 17
                                                            ReDim Preserve ht_ARRAY_Content.INT64_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                        Case 16
                                                            ReDim Preserve ht_ARRAY_Content.STRING_Array(ht_ARRAY_Content.Anzahl - 1)
                                                    End Select
                                                End If
                                                ht_ARRAY.Item(KeyIn) = ht_ARRAY_Content
                                            Else
                                                ' A missing buffer is created with the same fields
                                                ' and array choice as in LoadVDF_Setup.
                                                Dim ht_ARRAY_Content As New ht_ARRAY_Content_Structure
                                                ht_ARRAY_Content.GR = GR
                                                ht_ARRAY_Content.PV = PV
                                                ht_ARRAY_Content.Anzahl = .Anzahl + 1
                                                ht_ARRAY_Content.Offset = .Offset
                                                ht_ARRAY_Content.Gelesen = 0
                                                ht_ARRAY_Content.Timestamp = Now
                                                Select Case .VariablenTyp
                                                    Case 8, 9, 12, 13, 14
                                                        ReDim ht_ARRAY_Content.INT_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                    Case 15, 18
                                                        ReDim ht_ARRAY_Content.DOUBLE_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                    Case 17
                                                        ReDim ht_ARRAY_Content.INT64_ARRAY(ht_ARRAY_Content.Anzahl - 1)
                                                    Case 16
                                                        ReDim ht_ARRAY_Content.STRING_Array(ht_ARRAY_Content.Anzahl - 1)
                                                End Select
                                                ht_ARRAY.Add(KeyIn, ht_ARRAY_Content)
                                            End If
                                        End SyncLock
                                    Case Else
                                        .Anzahl = Bin_Daten(PV + 1024 + 512 + L)
                                End Select

                                tmp = Bin_Daten(PV + 1792 + L)
                                If tmp <> .Modus Then
                                    .Modus = CByte(tmp)
                                    Änderung = True
                                End If

                                tmp = Bin_Daten(PV + 2048 + L)
                                If tmp <> .Intervall Then
                                    .Intervall = CByte(tmp)
                                    Änderung = True
                                End If

                                tmp = B2I(Bin_Daten((PV * 2) + 2304 + L),
                                               Bin_Daten((PV * 2) + 1 + 2304 + L))
                                ' Unlike LoadVDF_Setup, a new default does not reset .Wert, so the
                                ' current value is kept.
                                If tmp <> .Vorgabe Then
                                    .Vorgabe = CShort(tmp)
                                    Änderung = True
                                End If

                                If .Kopplung > 0 And .Kopplung <= MaxKanäle Then
                                    KopplungOK = False
                                    Select Case .Kopplung
                                        Case 9, 10, 11, 12, 13, 14
                                            KopplungOK = True
                                        Case Else
                                            If Projekt.Kanal(.Kopplung - 1, 0) > 0 Then KopplungOK = True
                                    End Select
                                    ' A changed entry is accepted even when its channel is not
                                    ' configured in Projekt.Kanal, so its jobs are refreshed.
                                    If Änderung Then KopplungOK = True
                                    If KopplungOK Then
                                        If autoanzahl <= 0 Then
                                            Select Case VDF(GR, PV).VariablenTyp
                                                Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                                                    autoanzahl = 0
                                                Case Else
                                                    autoanzahl = .Anzahl
                                            End Select

                                            ' UpdateAuftrag replaces the pending job instead of
                                            ' appending, so rereading an unchanged entry does not
                                            ' duplicate it.
                                            UpdateAuftrag(GR, PV)
                                        Else
                                            autoanzahl = autoanzahl - 1
                                        End If
                                        ' While Vkk_STARTDELAY for the channel is -1 or -2 the
                                        ' active flag keeps its value; any other value sets the
                                        ' channel active.
                                        If Vkk_STARTDELAY(.Kopplung - 1) = -1 OrElse
                                            Vkk_STARTDELAY(.Kopplung - 1) = -2 Then
                                            Kanal_Info(.Kopplung - 1).Aktiv =
                                                Kanal_Info(.Kopplung - 1).Aktiv
                                        Else
                                            Kanal_Info(.Kopplung - 1).Aktiv = True
                                        End If
                                    End If
                                End If
                            End With
                        End If

                    Next
                Next

                ' Names are reloaded after the table, and every entry of the GRmax groups is
                ' flagged GlobalNameChanged, whether or not the filter selected it.
                If File.Exists(VDF_Globalnamen) Then
                    UpdateGlobalNametext(VDF_Globalnamen)
                    For GR = 0 To GRmax - 1
                        For PV = 0 To ScriptAnzahlMax
                            VDF(GR, PV).GlobalNameChanged = True
                        Next
                    Next
                End If
            Else
                MsgBox(sLocale(13) & " " & sLocale(27) & vbNewLine & VDF_File & vbNewLine & text_File)
            End If
        Catch ex As Exception
            MsgBox("error loading VDF!" & vbCrLf & GR.ToString & "/" & PV.ToString & vbCrLf & ex.ToString)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Re-queues one entry in the job lists of the channel that its current Kopplung names; a
    ''' coupling of 0 does nothing. The lock on VDF is taken first, then kAuftraege, then
    ''' kAuftraegeAll of that channel, the same order as in ClearAuftrag.
    ''' </summary>
    Sub UpdateAuftrag(ByVal GR As Integer, ByVal PV As Integer)
        SyncLock VDF
            Dim i As Integer
            Dim kad As Integer = VDF(GR, PV).Kopplung
            If kad > 0 Then
                SyncLock kAuftraege(kad - 1)
                    ' Only the first job with the same GR and PV is removed. Exit For is needed
                    ' because the loop's upper bound was fixed before RemoveAt shortened the list.
                    ' The entry comes back only if its mode is listed below, so mode 4 and
                    ' unlisted modes lose their pending job.
                    For i = 0 To kAuftraege(kad - 1).Count - 1
                        Dim tmp As New kAuftraege_Struct
                        tmp = kAuftraege(kad - 1).Item(i)
                        If tmp.GR = GR Then
                            If tmp.PV = PV Then
                                kAuftraege(kad - 1).RemoveAt(i)
                                Exit For
                            End If
                        End If
                    Next
                    ' Produktionsaufträge
                    Select Case VDF(GR, PV).Modus
                        ' Modes 0, 1, 2, 3 and 5 get their pending job back; modes 7 and 8 get
                        ' it back marked as called, as in LoadVDF_Setup.
                        Case 0, 1, 2, 3, 5
                            ' Mode 3 is re-queued here without creating an ht_ARRAY buffer.
                            Dim neuAuftrag As New kAuftraege_Struct
                            neuAuftrag.GR = CShort(GR)
                            neuAuftrag.PV = CShort(PV)
                            neuAuftrag.Wurdeaufgerufen = False
                            neuAuftrag.Erstesmal_zurück = False
                            kAuftraege(kad - 1).Add(neuAuftrag)
                        Case 7, 8
                            Dim neuAuftrag As New kAuftraege_Struct
                            neuAuftrag.GR = CShort(GR)
                            neuAuftrag.PV = CShort(PV)
                            neuAuftrag.Wurdeaufgerufen = True
                            neuAuftrag.Erstesmal_zurück = False
                            kAuftraege(kad - 1).Add(neuAuftrag)
                    End Select
                End SyncLock

                ' kAuftraegeAll gets an entry only if none with the same GR and PV exists, so
                ' repeated updates keep a single one.
                SyncLock kAuftraegeAll(kad - 1)
                    Dim team As Boolean = False
                    For i = 0 To kAuftraegeAll(kad - 1).Count - 1
                        Dim tmp As New kAuftraege_Struct
                        tmp = kAuftraegeAll(kad - 1).Item(i)
                        If tmp.GR = GR Then
                            If tmp.PV = PV Then
                                team = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not team Then
                        Dim neuAuftrag As New kAuftraege_Struct
                        neuAuftrag.GR = CShort(GR)
                        neuAuftrag.PV = CShort(PV)
                        kAuftraegeAll(kad - 1).Add(neuAuftrag)
                    End If
                End SyncLock

                ' For channels whose Projekt.Kanal type is 12 or 15, a refreshed job sets
                ' NeustartNötig and clears NeustartVerhindern.
                Select Case Projekt.Kanal(kad - 1, 0)
                    Case 12
                        Kanal_Info(kad - 1).NeustartNötig = True
                        Kanal_Info(kad - 1).NeustartVerhindern = False
                    Case 15
                        Kanal_Info(kad - 1).NeustartNötig = True
                        Kanal_Info(kad - 1).NeustartVerhindern = False
                End Select
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Removes the first job with this GR and PV from both job lists of the channel that VDF(GR,
    ''' PV).Kopplung currently names, under the same lock order as UpdateAuftrag. Callers must run
    ''' it before changing Kopplung.
    ''' </summary>
    Sub ClearAuftrag(ByVal GR As Integer, ByVal PV As Integer)
        SyncLock VDF
            Dim i As Integer
            Dim kad As Integer = VDF(GR, PV).Kopplung
            If kad > 0 Then
                SyncLock kAuftraege(kad - 1)
                    For i = 0 To kAuftraege(kad - 1).Count - 1
                        Dim tmp As New kAuftraege_Struct
                        tmp = kAuftraege(kad - 1).Item(i)
                        If tmp.GR = GR Then
                            If tmp.PV = PV Then
                                ' Exit For is required after RemoveAt for the same reason as in
                                ' UpdateAuftrag.
                                kAuftraege(kad - 1).RemoveAt(i)
                                Exit For
                            End If
                        End If
                    Next
                End SyncLock

                SyncLock kAuftraegeAll(kad - 1)
                    For i = 0 To kAuftraegeAll(kad - 1).Count - 1
                        Dim tmp As New kAuftraege_Struct
                        tmp = kAuftraegeAll(kad - 1).Item(i)
                        If tmp.GR = GR Then
                            If tmp.PV = PV Then
                                kAuftraegeAll(kad - 1).RemoveAt(i)
                                Exit For
                            End If
                        End If
                    Next
                End SyncLock
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Shows the seconds elapsed since the previous call, kept in the static t1; for calls 1500 ms
    ''' apart it shows about 1.5. An empty string only restarts the timer without a message. On the
    ''' first call the statics are set just before, so it shows about zero.
    ''' </summary>
    Sub _DBG(ByVal Instring As String)
        Static t1 As Integer = System.Environment.TickCount
        Static t2 As Integer = System.Environment.TickCount
        t2 = System.Environment.TickCount
        If Instring.Length > 0 Then
            MsgBox(Instring & vbNewLine & Format$(CDbl(t2 - t1) / 1000, "0.000"), MsgBoxStyle.Information)
        End If
        t1 = System.Environment.TickCount
    End Sub

    Public Sub Main()
        ' All start-up work runs in Main2.
        Main2()

    End Sub

    ''' <summary>
    ''' Ende des Laufzeitsystems: Kanäle beenden (Treiber entladen), VDF sichern.
    ''' </summary>
    Public Sub MainEnde()
        BeendenFlag = True
        ' Channels are ended for each index of RemoteKanal and skipped when it is Nothing;
        ' VDF_Speichern runs in either case.
        If RemoteKanal IsNot Nothing Then
            For i As Integer = 0 To RemoteKanal.Length - 1
                EndKanäle(i)
            Next
        End If
        VDF_Speichern()
    End Sub

End Module
