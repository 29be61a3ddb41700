' Gives scripts and function blocks one shared set of members, each implemented once for both
' interfaces, for picture navigation, picture offsets, CSV access and read-only project and
' channel settings. Offset setters write the glb_BildOffset_* fields, while the getters return the
' separate *_Copy fields, which no method here assigns. Goto_Picture and Call_Picture choose a
' path at run time: with a threaded script engine or a non-zero Projekt.FB they set
' Bildwechsel.ScriptAktiv and queue their DG1_ counterpart on fr through BeginInvoke; otherwise
' they call it directly. Both DG1_ methods end in fr.Calling_Picture, which gets False for a Goto
' and True for a Call. GetPVAdress and GetVkkInfo return their results only through ByRef
' arguments and catch their own exceptions.
Partial Class SCRIPTHost
    Partial Public Class CVOK
        Implements ScriptingInterfaces.LANNETEC.IVOK
        Implements FB_Interfaces.LANNETEC.IVOK

        ''' <summary>
        ''' Sets all three integer picture offsets in one call. Read_Offset_GR, Read_Offset_PV and
        ''' Read_Offset_Array return the _Copy fields instead, so a read right after this call does
        ''' not return these values unless something else has copied them over.
        ''' </summary>
        Public Sub Write_Offset_GR_PV_ARRAY(ByVal Value_GR As Integer, ByVal Value_pv As Integer, ByVal Value_Array As Integer) Implements ScriptingInterfaces.LANNETEC.IVOK.Write_Offset_GR_PV_Array, FB_Interfaces.LANNETEC.IVOK.Write_Offset_GR_PV_Array
            glb_BildOffset_GR = Value_GR
            glb_BildOffset_PV = Value_pv
            glb_BildOffset_Array = Value_Array
        End Sub

        ''' <summary>
        ''' The numbered Remote setters map to differently named fields: Remote1 writes the station,
        ''' Remote2 the data area and Remote3 the offset string.
        ''' </summary>
        Public Sub Write_Offset_Remote1(ByVal Value As String) Implements ScriptingInterfaces.LANNETEC.IVOK.Write_Offset_Remote1, FB_Interfaces.LANNETEC.IVOK.Write_Offset_Remote1
            glb_BildOffset_Station = Value
        End Sub

        Public Sub Write_Offset_Remote2(ByVal Value As String) Implements ScriptingInterfaces.LANNETEC.IVOK.Write_Offset_Remote2, FB_Interfaces.LANNETEC.IVOK.Write_Offset_Remote2
            glb_BildOffset_Datenbereich = Value
        End Sub

        Public Sub Write_Offset_Remote3(ByVal Value As String) Implements ScriptingInterfaces.LANNETEC.IVOK.Write_Offset_Remote3, FB_Interfaces.LANNETEC.IVOK.Write_Offset_Remote3
            glb_BildOffset_Offset = Value
        End Sub

        ''' <summary>
        ''' Returns the _Copy field, not glb_BildOffset_GR as written by Write_Offset_GR_PV_ARRAY.
        ''' </summary>
        Public Function Read_Offset_GR() As Integer Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_GR, FB_Interfaces.LANNETEC.IVOK.Read_Offset_GR
            Return glb_BildOffset_GR_Copy
        End Function

        Public Function Read_Offset_PV() As Integer Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_PV, FB_Interfaces.LANNETEC.IVOK.Read_Offset_PV
            Return glb_BildOffset_PV_Copy
        End Function

        Public Function Read_Offset_Array() As Integer Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_Array, FB_Interfaces.LANNETEC.IVOK.Read_Offset_Array
            Return glb_BildOffset_Array_Copy
        End Function

        ''' <summary>
        ''' Returns the station copy, which is the counterpart of what Write_Offset_Remote1 sets.
        ''' </summary>
        Public Function Read_Offset_Remote1() As String Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_Remote1, FB_Interfaces.LANNETEC.IVOK.Read_Offset_Remote1
            Return glb_BildOffset_Station_Copy
        End Function

        Public Function Read_Offset_Remote2() As String Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_Remote2, FB_Interfaces.LANNETEC.IVOK.Read_Offset_Remote2
            Return glb_BildOffset_Datenbereich_Copy
        End Function

        Public Function Read_Offset_Remote3() As String Implements ScriptingInterfaces.LANNETEC.IVOK.Read_Offset_Remote3, FB_Interfaces.LANNETEC.IVOK.Read_Offset_Remote3
            Return glb_BildOffset_Offset_Copy
        End Function

        ''' <summary>
        ''' Numeric offsets default to 0 and string offsets default to "-999". Both defaults are
        ''' passed unchanged down to fr.Calling_Picture, so the sentinel reaches the picture code as
        ''' a string.
        ''' </summary>
        Public Sub Goto_Picture(ByVal PictureNumber As Integer, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, _
                                Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999") Implements ScriptingInterfaces.LANNETEC.IVOK.Goto_Picture, FB_Interfaces.LANNETEC.IVOK.Goto_Picture
            Try
                ' Either condition makes the change asynchronous: the method returns before the
                ' picture has switched, and ScriptAktiv is set only on this path.
                If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                    ' Set before queueing, so the flag is already true when the delegate later
                    ' runs on fr's thread.
                    Bildwechsel.ScriptAktiv = True

                    Dim _DG As New DG_TYPE_Goto_Picture(AddressOf DG1_Goto_Picture)
                    ' BeginInvoke passes the array positionally, so its order must match
                    ' DG1_Goto_Picture's parameters exactly, and all seven values must be present,
                    ' because optional defaults are not applied through an object array.
                    fr.BeginInvoke(_DG, New Object() {PictureNumber, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, Offset_Remote2, Offset_Remote3})
                Else
                    ' Without threading or function blocks, the change runs synchronously on the
                    ' caller's thread, and any exception from it is caught below.
                    DG1_Goto_Picture(PictureNumber, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, Offset_Remote2, Offset_Remote3)
                End If
            Catch ex As Exception
                ' Only exceptions from queueing or from the direct call reach this handler, and
                ' they go to the script debug output. Exceptions inside the queued
                ' delegate are raised on fr's thread, not here.
                DebugMeldung("ERR Goto_Picture:" & ex.ToString, 1)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the Goto: it clears glbBildIndexAlt, then opens the picture with the not-called
        ''' flag and no position.
        ''' </summary>
        Public Sub DG1_Goto_Picture(ByVal PictureNumber As Integer, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, Optional ByVal Offset_Remote1 As String = "-999", _
                                    Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")
            ' This reset happens only on the Goto path. DG1_Call_Picture leaves glbBildIndexAlt as
            ' it is.
            glbBildIndexAlt = 0
            ' False together with X = Y = -1 marks a plain picture switch. OFFSET_Remote2 refers
            ' to the Offset_Remote2 parameter, because VB names are case-insensitive.
            fr.Calling_Picture(PictureNumber, False, -1, -1, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, OFFSET_Remote2, Offset_Remote3)
        End Sub

        ''' <summary>
        ''' Same dispatch as Goto_Picture, plus an X/Y position that defaults to -1 and is passed
        ''' through unchanged.
        ''' </summary>
        Public Sub Call_Picture(ByVal PictureNumber As Integer, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, _
                                Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, _
                                Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999") Implements ScriptingInterfaces.LANNETEC.IVOK.Call_Picture, FB_Interfaces.LANNETEC.IVOK.Call_Picture
            Try
                ' The same condition as Goto_Picture, so both navigation calls go asynchronous or
                ' synchronous together.
                If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                    Bildwechsel.ScriptAktiv = True

                    Dim _DG As New DG_TYPE_Call_Picture(AddressOf DG1_Call_Picture)
                    ' The nine values follow DG1_Call_Picture's parameter order, and X and Y come
                    ' right after PictureNumber.
                    fr.BeginInvoke(_DG, New Object() {PictureNumber, X, Y, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, Offset_Remote2, Offset_Remote3})
                Else
                    DG1_Call_Picture(PictureNumber, X, Y, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, Offset_Remote2, Offset_Remote3)
                End If
            Catch ex As Exception
                ' As in Goto_Picture, only queueing or direct-call failures are logged here.
                DebugMeldung("ERR Call_Picture:" & ex.ToString, 1)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the picture with the called flag set to True and the given position, and does not
        ''' touch glbBildIndexAlt.
        ''' </summary>
        Public Sub DG1_Call_Picture(ByVal PictureNumber As Integer, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, _
                                    Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, _
                                    Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")
            fr.Calling_Picture(PictureNumber, True, X, Y, Offset_GR, Offset_pv, Offset_Array, Offset_Remote1, OFFSET_Remote2, Offset_Remote3)
        End Sub

        Public Sub FB_Init(ByVal FBNr As Integer) Implements FB_Interfaces.LANNETEC.IVOK.FB_Init, ScriptingInterfaces.Lannetec.IVOK.FB_Init

        End Sub

        Public Sub FB_Close(ByVal FBNr As Integer) Implements FB_Interfaces.LANNETEC.IVOK.FB_Close, ScriptingInterfaces.Lannetec.IVOK.FB_Close

        End Sub

        Public Sub FB_Execute(ByVal FBNr As Integer) Implements FB_Interfaces.LANNETEC.IVOK.FB_Execute, ScriptingInterfaces.Lannetec.IVOK.FB_Execute

        End Sub

        Public Sub FB_Pause(ByVal FBNr As Integer) Implements FB_Interfaces.LANNETEC.IVOK.FB_Pause, ScriptingInterfaces.Lannetec.IVOK.FB_Pause

        End Sub

        Public Sub FB_Resume(ByVal FBNr As Integer) Implements FB_Interfaces.LANNETEC.IVOK.FB_Resume, ScriptingInterfaces.Lannetec.IVOK.FB_Resume

        End Sub

        Public Sub FB_ReLoad(Optional ByVal FBNr As Integer = -1) Implements FB_Interfaces.LANNETEC.IVOK.FB_ReLoad, ScriptingInterfaces.Lannetec.IVOK.FB_ReLoad

        End Sub

        Public Sub FB_UpdateParameter(Optional ByVal FBNr As Integer = -1) Implements FB_Interfaces.LANNETEC.IVOK.FB_UpdateParameter, ScriptingInterfaces.Lannetec.IVOK.FB_UpdateParameter

        End Sub

        ''' <summary>
        ''' Passes through to ReadCSV. The separator defaults to ";" and the Encoder code to 0.
        ''' </summary>
        Public Function Read_CSV(ByVal Filename As String, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0) As String(,) Implements ScriptingInterfaces.LANNETEC.IVOK.Read_CSV, FB_Interfaces.LANNETEC.IVOK.Read_CSV
            Return ReadCSV(Filename, sTrenner, Encoder)
        End Function

        Public Function Write_CSV(ByVal Filename As String, ByVal Stringfield(,) As String, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0, Optional ByVal Overwrite As Integer = 0) As Boolean Implements ScriptingInterfaces.LANNETEC.IVOK.Write_CSV, FB_Interfaces.LANNETEC.IVOK.Write_CSV
            ' No Try here, so an exception from WriteCSV propagates to the script caller.
            WriteCSV(Filename, Stringfield, sTrenner, Encoder, Overwrite)
            ' True is returned whenever WriteCSV returns without throwing; its own result is not
            ' examined.
            Return True
        End Function

        Public Function Read_XLSX(ByVal Filename As String, Optional ByVal SheetName As String = "") As String(,) Implements FB_Interfaces.LANNETEC.IVOK.Read_XLSX, ScriptingInterfaces.Lannetec.IVOK.Read_XLSX

        End Function

        Public Function Write_XLSX(ByVal Filename As String, ByVal Stringfield(,) As String, Optional ByVal SheetName As String = "", Optional ByVal Overwerite As Integer = 0) As Boolean Implements FB_Interfaces.LANNETEC.IVOK.Write_XLSX, ScriptingInterfaces.Lannetec.IVOK.Write_XLSX

        End Function

        ''' <summary>
        ''' Returns one group of project settings, chosen by Index, through the ByRef arguments.
        ''' Only the arguments a case assigns change; the rest keep the caller's values.
        ''' </summary>
        Public Sub GetPVAdress(Index As Integer, ByRef Gr As Integer, ByRef PV As Integer, ByRef Offset As Integer, ByRef Anzahl As Integer, Optional ByRef String1 As String = "", Optional ByRef String2 As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.GetPVAdr, FB_Interfaces.Lannetec.IVOK.GetPVAdr
            ' Zero-based sub-index for the range cases, derived from Index minus the first index
            ' of the range.
            Dim UA As Integer
            ' A failure in any case leaves the ByRef arguments assigned before the throw in their
            ' new state.
            Try
                ' Index aufschlüsseln Systeminfos
                Select Case Index
                    ' Index 0 and 15 match but assign nothing. Indexes with no Case at all, such
                    ' as negatives, 16–19, 46–49, 52, 59, 77–79 and anything above 80, also return
                    ' everything unchanged.
                    Case 0
                    Case 1     ' Gr Takt   PV Version Offset Desktop-Nr  String 1 EXE_pfad, String2 Prj Name
                        Gr = Projekt.Systemtakt
                        PV = Projekt.ProjektEditorVersion
                        Offset = DesktopNR
                        ' The process command line, trimmed of surrounding whitespace.
                        String1 = GetCommandLineApi.Trim
                        String2 = m_ProjectFile
                    Case 2   ' Startbild + Idle Stanby String1 Editor-Version
                        Gr = Projekt.Startbild
                        PV = Projekt.idlePictureNr
                        Offset = Projekt.idlePictureTime
                        Anzahl = CInt(glb_UserAbmeldenBeiBildWechselInaktivität)
                        ' The version of the assembly running this code, formatted by
                        ' Version.ToString.
                        String1 = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
                    Case 3   ' Sprache
                        Gr = Projekt.Sprache_PV.GR
                        PV = Projekt.Sprache_PV.PV
                        Offset = Projekt.Sprache_PV.Offset
                        Anzahl = Projekt.SprachUmSchaltung
                    ' Four server settings fill all four integer slots, and the two info strings
                    ' go to String1 and String2.
                    Case 4   ' Eigener TCP Listenport
                        Gr = Projekt.TCPIP_Server
                        PV = Projekt.ISO_TCP_Server
                        Offset = Projekt.MODBUS_TCP_Server
                        Anzahl = Projekt.HTML
                        String1 = Projekt.Info_Bezeichnung
                        String2 = Projekt.Info_Firma
                    Case 5
                        Gr = CInt(Projekt.FensterModus)
                        PV = Projekt.VDFSichern
                        Offset = CInt(Projekt.Remanent)
                        Anzahl = CInt(glb_Show_Value_is_Valid_in_Field)
                        String1 = Projekt.Info_Sitz
                        String2 = Projekt.Info_Name
                    Case 6
                        Gr = Projekt.Hardcopy
                        PV = Projekt.MehrfachInstanzen
                        Offset = Projekt.WinMenüSperren
                        Anzahl = Projekt.InfoTexte
                        String1 = Projekt.Info_Datum
                    Case 7
                        Gr = Projekt.SymboleEntladen
                        PV = Projekt.Administrationstool
                        Offset = Projekt.Spracherkennung
                    Case 8
                        Gr = Projekt.Scripte
                        PV = Projekt.FB
                        Offset = Projekt.Zeit_VDF_REMOTE
                    Case 9 'Tagmon
                        Gr = Projekt.TagMon.GR
                        PV = Projekt.TagMon.PV
                        Offset = Projekt.TagMon.Offset
                        Anzahl = Projekt.TagMon.BitAnzahl
                    Case 10 ' Stdmin
                        Gr = Projekt.StdMin.GR
                        PV = Projekt.StdMin.PV
                        Offset = Projekt.StdMin.Offset
                        Anzahl = Projekt.StdMin.BitAnzahl
                    ' Offset and Anzahl are not assigned here and keep the caller's values.
                    Case 11 ' Log am Sys_db
                        Gr = Projekt.Sys_LOG
                        PV = Projekt.Bedien_LOG
                        String1 = Projekt.LOG_Kat
                        String2 = Projekt.LOGDBConnection
                    Case 12
                        Gr = Projekt.OhneStatusleiste
                        PV = Projekt.KleineStatusleiste
                        Offset = CInt(EingabeRahmenUnsichtbar)
                        Anzahl = CInt(MouseUnsichtbar)
                        String1 = Projekt.Tastenkombination_StatusLeiste
                    Case 13
                        Gr = Projekt.PS
                        PV = CInt(Projekt.GSM_Empfang)
                        Offset = CInt(Projekt.GlobalSharedMemory)
                    Case 14
                        Gr = Projekt.VDF_Auffrischen_PV.GR
                        PV = Projekt.VDF_Auffrischen_PV.PV
                        Offset = Projekt.VDF_Auffrischen_PV.Offset
                        Anzahl = Projekt.VDF_Auffrischen_PV.BitAnzahl
                    Case 15

                    ' Index 20 also returns MeldeLanguage, in PV; Index 45 returns it again, in
                    ' Gr.
                    Case 20 ' Meldesystem GR/PV
                        Gr = Projekt.Melde
                        PV = Projekt.MeldeLanguage
                    Case 21
                        Gr = Projekt.MeldeBits_PV.GR
                        PV = Projekt.MeldeBits_PV.PV
                        Offset = Projekt.MeldeBits_PV.Offset
                        Anzahl = Projekt.MeldeBits_PV.BitAnzahl
                        String1 = Projekt.MeldeArchiv
                    Case 22
                        Gr = Projekt.MeldeQuittierung_PV.GR
                        PV = Projekt.MeldeQuittierung_PV.PV
                        Offset = Projekt.MeldeQuittierung_PV.Offset
                        Anzahl = Projekt.MeldeQuittierung_PV.BitAnzahl
                    Case 23
                        Gr = Projekt.MeldeRückmeldung_PV.GR
                        PV = Projekt.MeldeRückmeldung_PV.PV
                        Offset = Projekt.MeldeRückmeldung_PV.Offset
                        Anzahl = Projekt.MeldeRückmeldung_PV.BitAnzahl
                    Case 24
                        Gr = Projekt.MeldeSammelMeldung_PV.GR
                        PV = Projekt.MeldeSammelMeldung_PV.PV
                        Offset = Projekt.MeldeSammelMeldung_PV.Offset
                        Anzahl = Projekt.MeldeSammelMeldung_PV.BitAnzahl
                    Case 25
                        Gr = Projekt.MeldeFernSammelquittierung_PV.GR
                        PV = Projekt.MeldeFernSammelquittierung_PV.PV
                        Offset = Projekt.MeldeFernSammelquittierung_PV.Offset
                        Anzahl = Projekt.MeldeFernSammelquittierung_PV.BitAnzahl
                    Case 26
                        Gr = Projekt.MeldeSammelVon
                        PV = Projekt.MeldeSammelBis
                    Case 27
                        Gr = Projekt.MeldeBildMeldung_PV.GR
                        PV = Projekt.MeldeBildMeldung_PV.PV
                        Offset = Projekt.MeldeBildMeldung_PV.Offset
                        Anzahl = Projekt.MeldeBildMeldung_PV.BitAnzahl
                    Case 28
                        Gr = Projekt.MeldeAkustikMeldung_PV.GR
                        PV = Projekt.MeldeAkustikMeldung_PV.PV
                        Offset = Projekt.MeldeAkustikMeldung_PV.Offset
                        Anzahl = Projekt.MeldeAkustikMeldung_PV.BitAnzahl

                    ' Sixteen message classes: for example, Index 31 gives UA = 2 and reads the
                    ' third entry of each class array.
                    Case 29 To 44   ' Meldeklassen
                        UA = Index - 29
                        Gr = Projekt.MeldeVonZeile(UA)
                        PV = Projekt.MeldeBisZeile(UA)
                        ' The colours come back as signed ARGB integers, so opaque colours, with
                        ' alpha FF, are negative numbers.
                        Offset = Projekt.MeldeVGFarbe(UA).ToArgb
                        Anzahl = Projekt.MeldeHGFarbe(UA).ToArgb
                        String1 = Projekt.MeldeBereiche(UA)

                    Case 45
                        Gr = Projekt.MeldeLanguage
                        PV = Projekt.MeldeProtoDatei
                        Offset = Projekt.MeldeProtoDrucken

                    Case 50
                        Gr = Projekt.Proto
                    Case 51
                        Gr = Projekt.Protok4(0)
                        PV = Projekt.Protok4(1)
                        Offset = Projekt.Protok4(2)
                        Anzahl = Projekt.Protok4(3)
                        String1 = Projekt.Protok6
                    Case 53
                        Gr = Projekt.Protok1(0)
                        PV = Projekt.Protok1(1)
                        Offset = Projekt.Protok1(2)
                        Anzahl = Projekt.Protok1(3)
                    Case 54
                        Gr = Projekt.Protok1(4)
                        PV = Projekt.Protok1(5)
                        Offset = Projekt.Protok1(6)
                        Anzahl = Projekt.Protok1(7)
                    Case 55
                        Gr = Projekt.Protok1(8)
                        PV = Projekt.Protok1(9)
                        Offset = Projekt.Protok1(10)
                        Anzahl = Projekt.Protok1(11)
                    Case 56
                        Gr = Projekt.Protok1(12)
                        PV = Projekt.Protok1(13)
                        Offset = Projekt.Protok1(14)
                        Anzahl = Projekt.Protok1(15)
                    ' Protok5 is not read in order: Index 57 takes elements 0, 1, 2 and 4, and
                    ' Index 58 takes 5, 6 and then 3 for Offset.
                    Case 57
                        Gr = Projekt.Protok5(0)
                        PV = Projekt.Protok5(1)
                        Offset = Projekt.Protok5(2)
                        Anzahl = Projekt.Protok5(4)
                    Case 58
                        Gr = Projekt.Protok5(5)
                        PV = Projekt.Protok5(6)
                        Offset = Projekt.Protok5(3)

                    Case 60
                        Gr = Projekt.Rezept
                        PV = Projekt.Protok8(0)
                        Offset = Projekt.Rezept_Aktualisieren
                        String1 = Projekt.RezeptOrdner

                    ' Sixteen recipe chains: for example, Index 63 gives UA = 2.
                    Case 61 To 76   ' Rez.-Verkettungen
                        UA = Index - 61
                        Gr = Projekt.Rezept1(UA)
                        PV = Projekt.Rezept2(UA)
                        Offset = Projekt.Rezept3(UA)
                        Anzahl = Projekt.Rezept4(UA)
                        ' If Rezeptur.Verkettungen is shorter than UA + 1, String1 keeps the
                        ' caller's value, while the four integers are still set.
                        If UA < Rezeptur.Verkettungen.Length Then
                            String1 = Rezeptur.Verkettungen(UA).ToString
                        End If

                    ' When PasswortVerwaltung is 0, only Gr is assigned, and Offset and String1
                    ' keep the caller's values.
                    Case 80 ' Passwort Level
                        Gr = Projekt.PasswortVerwaltung
                        If Projekt.PasswortVerwaltung <> 0 Then
                            Offset = CInt(BenutzerVerwaltung.UserLoginTimerValue)
                            String1 = BenutzerVerwaltung.Akt_Benutzer.Benutzername
                        End If
                End Select

            Catch ex As Exception
                ' The exception text replaces String1, so a caller can tell a failure only by the
                ' content of String1.
                String1 = ex.ToString
            End Try

        End Sub

        Public Sub SetPVAdress(ByVal Index As Integer, ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) Implements FB_Interfaces.LANNETEC.IVOK.SetPVAdr, ScriptingInterfaces.Lannetec.IVOK.SetPVAdr

        End Sub

        ''' <summary>
        ''' Reports the settings of channel vkkNR, which is 1-based.
        ''' </summary>
        Public Sub GetVkkInfo(ByVal vkkNR As Integer, ByRef vkkName As String, ByRef Name1 As String, ByRef Name2 As String, ByRef name3 As String, ByRef DllName As String, ByRef extended() As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkInfo, FB_Interfaces.Lannetec.IVOK.GetVkkInfo
            Try
                ' J is reused as the column counter in the copy loop below.
                Dim i, J As Integer
                Dim ALiasname As String
                ' A zero or negative number returns with every ByRef argument untouched.
                If vkkNR <= 0 Then Exit Sub
                i = vkkNR
                ' Converts to a zero-based index: vkkNR 3 becomes i = 2.
                i -= 1
                ' Only Kanal_Info is bounds-checked. If the Projekt arrays are shorter, indexing
                ' them throws, and the exception is swallowed below.
                If i > UBound(Kanal_Info) Then Exit Sub
                ' A zero in column 0 ends the call before any output is written.
                If Projekt.Kanal(i, 0) = 0 Then Exit Sub

                J = Projekt.Kanal(i, 0)
                vkkName = ""
                ALiasname = ""
                ' A non-blank alias wins. Only when there is none does the name come from the
                ' remote channel's DRANETRA_Version.
                If Not Projekt.Channel_Alias_Names(i) Is Nothing AndAlso Projekt.Channel_Alias_Names(i).Trim.Length > 0 Then
                    ALiasname = (Projekt.Channel_Alias_Names(i).Trim)
                    If ALiasname.Length > 0 Then vkkName = ALiasname
                Else
                    vkkName = ""
                    If RemoteKanal(i) IsNot Nothing Then
                        ' Uppercasing first lets the case-sensitive Replace match LANNETEC in any
                        ' casing, and the whole name comes back in upper case. Without a remote
                        ' channel, vkkName stays empty.
                        vkkName = Replace(RemoteKanal(i).DRANETRA_Version.ToUpper, "LANNETEC", ProductName)
                    End If
                End If

                ' The three name strings come straight from the project's remote name, port and
                ' extra setting for this channel.
                Name1 = Projekt.RemoteName(i)
                Name2 = Projekt.RemotePort(i)
                name3 = Projekt.RemoteZusatz(i)
                ' Assigned before the extended check, so callers that pass Nothing still get every
                ' string output.
                DllName = Kanal_Info(i).DLLName

                ' Passing Nothing skips only the integer copy; the string outputs are already set.
                If extended Is Nothing Then Exit Sub    'siehe AddChannel
                ' Copies up to 20 columns, limited by the caller's array. For example, a 5-element
                ' array receives columns 0–4, and a 30-element array keeps elements 20–29
                ' unchanged.
                For J = 0 To 19
                    If extended.Length > J Then
                        extended(J) = Projekt.Kanal(i, J)
                    End If
                Next
            Catch ex As Exception
                ' The exception is swallowed: outputs assigned before the failure stay set, and
                ' the caller gets no error indication.
                Dim X As String = ex.ToString
                X = X
            End Try
        End Sub


    End Class
End Class
