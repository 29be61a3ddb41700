' Loads, initialises and unloads a driver object per channel, chosen from the channel code in
' Projekt.Kanal(I, 0) and held in RemoteKanal(I), and keeps the per-channel job lists in
' kAuftraege in step with it by clearing their Wurdeaufgerufen, EreignisFlag and Erstesmal_zurück
' flags. Kanal_Info(I) is the shared state: Aktiv gates every job-list routine, and an
' AuftragsListe of -1 set by EndKanäle or initKanäle is switched to 0 by the next VDF_Auffrischen
' pass. VDF_Aufgefrischt_Reset and VDF_Aufgefrischt_Status work as a pair on the first job whose
' group and PV range match, the first clearing Erstesmal_zurück and the second reading it back.
' The file also loads script assemblies from the project folder into Scripte, starts the script
' thread, and keeps two text hashes keyed as "number:language".
Imports FB_Interfaces
Imports CALROZO.[Global]
Imports ScriptingInterfaces
Imports Schnittstellen
Imports System.IO

Partial Public Module ModGlobal


    ' Anzahl Kanäle
    ' Hostcallbackfunktion für VKMs 

    ' Sprach Labels

    'Kanal Objekte

    ' Projektdaten

    ' Variablen

    ' DRANETRA Struktur Deklaration 

    ' DRANETRA SChreibaufträge

    ' Bearbeutungsliste für Kanal

    ' Scripte 

    ' Hash für Kanaltexte

    ' Hash für Feldtexte

#Region "Kanal"
    ''' <summary>
    ''' Shuts down the driver of channel I, which is zero-based (the log shows I + 1), then acts on
    ''' the code in element 0 of the channel configuration: for "X" it waits, for "n" it resets the
    ''' job list so the next pass starts over, and for any other non-zero code it does nothing
    ''' further. RemoteKanal(I) keeps its instance afterwards, and every exception, a thread abort
    ''' included, is caught and ignored.
    ''' </summary>
    Public Sub EndKanäle(ByVal I As Integer)

        Dim B As Short
        Dim c() As Short
        Dim j As Integer
        Dim kAuf As New kAuftraege_Struct

        Try
            ' When no driver was created for this channel, nothing is logged or reset.
            If Not RemoteKanal(I) Is Nothing Then

                ' 21 elements are passed to DRANETRA_Beenden; their contents are not read afterwards.
                ReDim c(20)
                ' alten DRANETRAUnloaden
                SysLog(11, "unload DRANETRA(" & (I + 1).ToString & ") " & RemoteKanal(I).DRANETRA_Version, 0, 0, [Global].BenutzerVerwaltung.Akt_Benutzer.Benutzername, "", "", "")
                DebugMeldung("unload DRANETRA(" & (I + 1).ToString & ") " & RemoteKanal(I).DRANETRA_Version, 0)

                If DRANETRA_LOG Then
                    Write_DRANETRA_LOG(I + 1, "Unload DRANETRA")
                End If

                ' Runs before the code is checked, so every loaded driver is told to stop, even
                ' one whose code is 0.
                RemoteKanal(I).DRANETRA_Beenden(c)

                ' auf Kanalende warten , DRANETRA = "X"
                B = Projekt.Kanal(I, 0)
                ' Code 0 means no driver type is configured. DRANETRA_Beenden has already run, so only
                ' the waiting and list reset are skipped.
                If B = 0 Then Exit Sub

                Select Case B
                    ' Busy-waits 500 times Sleep(1), which is at least half a second and often
                    ' more because Sleep(1) can last longer than one millisecond, giving the
                    ' driver time to finish.
                    Case Asc("X")
                        DebugMeldung("waiting for finish DRANETRA(" & (I + 1).ToString & ") " & RemoteKanal(I).DRANETRA_Version, 0)
                        For j = 1 To 500

                            Threading.Thread.Sleep(1)
                        Next
                    ' Despite the German note, both Wurdeaufgerufen and EreignisFlag are cleared
                    ' on each job, so every job counts as not yet called and the list is read
                    ' again from the start.
                    Case Asc("n")
                        'wegen REset flag kein Neustart
                        'alle Aufträge als aufgerufen markieren
                        For j = 0 To kAuftraege(I).Count - 1
                            ' The list holds structures, so kAuf is a copy and must be written
                            ' back to the list for the change to take effect.
                            kAuf = kAuftraege(I)(j)
                            kAuf.Wurdeaufgerufen = False
                            kAuf.EreignisFlag = False

                            SyncLock kAuftraege(I)
                                ' Bearbeitungsliste updaten
                                kAuftraege(I)(j) = kAuf
                            End SyncLock

                        Next
                        ' AuftragsListe = -1 puts the channel into its initial state, which the
                        ' next VDF_Auffrischen pass switches back to 0.
                        Kanal_Info(I).Erstesmal_Komplett_Durch = False
                        Kanal_Info(I).AuftragsListe = -1

                End Select
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
        End Try

    End Sub

    ' Auffrischen der Filler Variablen
    Public Function VDF_Auffrischen(ByVal VdfGruppeAufrischenWert As Integer, Optional ByVal vaPVNR As Integer = -1) As Boolean

        ' Static, so it keeps its value across calls: a second call with the same group value
        ' returns False at once without touching any job. Calling with -1 only stores -1, so the
        ' group after it is handled again, for example 5, -1, 5 refreshes group 5 twice.
        Static VDFGruppe_Sync As Short = -1
        Dim B As Integer
        Dim j As Integer
        Dim kAuf As New kAuftraege_Struct
        Dim k As Integer
        Dim Doit As Boolean

        Try

            Doit = False
            If VDFGruppe_Sync = VdfGruppeAufrischenWert Then Exit Function
            VDFGruppe_Sync = VdfGruppeAufrischenWert
            If VdfGruppeAufrischenWert = -1 Then Exit Function

            ' Bearbeitung alle Kanäle holen

            For B = 0 To MaxKanäle
                ' Channels 10 to 18 are never refreshed here; channels 8 and 9 are, unlike in the
                ' two routines below.
                If B >= 10 And B <= 18 Then Continue For
                If Kanal_Info(B).Aktiv = False Then Continue For
                If Not kAuftraege(B) Is Nothing Then
                    If kAuftraege(B).Count > 0 Then
                        For k = 0 To kAuftraege(B).Count - 1

                            ' While the channel's list is still at -1, the first job reached only
                            ' switches it to 0 and is skipped. The later jobs of the same channel
                            ' in this pass then see 0 and are checked normally.
                            If Kanal_Info(B).AuftragsListe > -1 Then
                                kAuf = kAuftraege(B)(k)
                                Select Case VdfGruppeAufrischenWert
                                    Case -1
                                        Continue For
                                    Case 999
                                        ' alles auffrischen
                                        kAuf.Wurdeaufgerufen = False
                                        ' The structure copy goes back into the list, otherwise
                                        ' the cleared flag would be lost.
                                        kAuftraege(B)(k) = kAuf
                                        Doit = True
                                    Case Else
                                        If VdfGruppeAufrischenWert = kAuf.GR Then
                                            'gruppe stimmt ueberein
                                            ' check auf freigabe dieses PV    
                                            Dim go As Boolean = False
                                            ' -1 means the whole group, with no PV filter.
                                            If vaPVNR = -1 Then go = True
                                            If go = False AndAlso kAuf.PV = vaPVNR Then go = True
                                            ' The range includes both ends: a job with PV 10 whose
                                            ' VDF(GR, 10).Anzahl is 4 matches vaPVNR 10 through
                                            ' 14.
                                            If go = False AndAlso (vaPVNR >= kAuf.PV And vaPVNR <= kAuf.PV + VDF(kAuf.GR, kAuf.PV).Anzahl) Then go = True
                                            If go Then
                                                kAuf.Wurdeaufgerufen = False
                                                kAuftraege(B)(k) = kAuf
                                                Doit = True
                                            End If
                                        End If
                                End Select
                            Else
                                ' Verhindern dass in Initprozess alle Werte abgefragt werden
                                Kanal_Info(B).AuftragsListe = 0
                            End If
                        Next k
                    End If
                End If
            Next B
            ' Only reached after all channels are scanned; any exception returns False, even if
            ' some jobs were already marked.
            Return Doit
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' After a write to PV vaPVNR of group vaGruppe, finds the first job of a user channel whose PV
    ''' range covers it and clears its Erstesmal_zurück and Wurdeaufgerufen flags, so the value is
    ''' read again. VDF_Aufgefrischt_Status then reports False for it until Erstesmal_zurück is set
    ''' True again.
    ''' </summary>
    Public Sub VDF_Aufgefrischt_Reset(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer)
        Dim A As Integer
        Dim k As Integer
        Dim kAuf As kAuftraege_Struct

        Try
            ' A PV with no Kopplung value (0) has no job to reset.
            If VDF(vaGruppe, vaPVNR).Kopplung = 0 Then
                Exit Sub
            End If

            Select Case VDF(vaGruppe, vaPVNR).Kopplung
                ' Kopplung values 8 to 14 are left out, just as channels 8 to 18 are skipped in
                ' the loop below.
                Case 8, 9, 10, 11, 12, 13, 14
                    Exit Sub
                Case Else
                    For A = 0 To MaxKanäle

                        If A >= 8 And A <= 18 Then Continue For
                        If Kanal_Info(A).Aktiv = False Then Continue For
                        If Not kAuftraege(A) Is Nothing Then
                            If kAuftraege(A).Count > 0 Then
                                For k = 0 To kAuftraege(A).Count - 1
                                    ' kAuf is a copy of the structure and goes back into the list
                                    ' under the list's lock.
                                    kAuf = kAuftraege(A)(k)

                                    ' richtige gruppe?
                                    If kAuf.GR = vaGruppe Then
                                        ' richtiger PV geschrieben ?
                                        If vaPVNR >= kAuf.PV AndAlso _
                                            vaPVNR <= kAuf.PV + VDF(kAuf.GR, kAuf.PV).Anzahl Then
                                            ' so , auch Gruppe in Reset setzen und exit
                                            kAuf.Erstesmal_zurück = False
                                            kAuf.Wurdeaufgerufen = False
                                            SyncLock kAuftraege(A)
                                                ' Bearbeitungsliste updaten
                                                kAuftraege(A)(k) = kAuf
                                            End SyncLock
                                            ' Only the first matching job is reset; another job of
                                            ' a later channel covering the same PV keeps its
                                            ' flags.
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Next
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the PV has been read back since VDF_Aufgefrischt_Reset by returning the
    ''' Erstesmal_zurück flag of the first matching job on channels 0 to 7 and from 19 up. A PV with
    ''' Kopplung 0 or 8 to 14, or one that no job covers, counts as refreshed (True), and an
    ''' exception returns the Boolean default of False.
    ''' </summary>
    Public Function VDF_Aufgefrischt_Status(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Boolean
        Dim A As Integer
        Dim k As Integer
        Dim kAuf As kAuftraege_Struct

        Try

            ' No Kopplung value (0) means no channel reads this PV, so there is nothing to wait
            ' for.
            If VDF(vaGruppe, vaPVNR).Kopplung = 0 Then
                VDF_Aufgefrischt_Status = True
                Exit Function
            End If

            Select Case VDF(vaGruppe, vaPVNR).Kopplung
                Case 8, 9, 10, 11, 12, 13, 14
                    VDF_Aufgefrischt_Status = True
                    Exit Function
                Case Else

                    For A = 0 To MaxKanäle
                        ' check nur für Benutzerkanal machen

                        If A >= 8 And A <= 18 Then Continue For
                        If Kanal_Info(A).Aktiv = False Then Continue For
                        If Not kAuftraege(A) Is Nothing Then
                            If kAuftraege(A).Count > 0 Then
                                For k = 0 To kAuftraege(A).Count - 1
                                    kAuf = kAuftraege(A)(k)

                                    ' richtige gruppe?
                                    If kAuf.GR = vaGruppe Then
                                        ' richtiger PV geschrieben ?
                                        If vaPVNR >= kAuf.PV AndAlso _
                                            vaPVNR <= kAuf.PV + VDF(kAuf.GR, kAuf.PV).Anzahl Then
                                            ' Uses the same inclusive PV range as the reset
                                            ' routine, so both always find the same job: PV 20
                                            ' with Anzahl 3 covers 20 to 23.
                                            Return kAuf.Erstesmal_zurück
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' No job of any active channel covers this PV, so a caller waiting on it is
                    ' not blocked.
                    Return True
            End Select

        Catch ex As Exception
        End Try

    End Function
#End Region

#Region "init Kanal"

    ''' <summary>
    ''' Creates and initialises the driver of zero-based channel I. Slot 8 always loads
    ''' DRANETRA_0.dll. The other slots translate the channel code, set OffsetSchritt, Vkk32B_HL and
    ''' NeustartVerhindern, and then load an EXE driver or a DLL driver. The channel becomes Aktiv
    ''' only when the driver leaves element 9 of the configuration array at 0.
    ''' </summary>
    Public Sub initKanäle(ByVal I As Integer)
        If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle")

        ' Reset on each init, so the channel has to complete a successful read again.
        Kanal_Info(I).Erstesmal_Erfolgreich_gelesen = False

        ' auch alle Kanäle reinit müssen die PVs neu lesen!
        For k As Integer = 0 To kAuftraege(I).Count - 1
            Dim kAuf As kAuftraege_Struct = kAuftraege(I)(k)
            If kAuf.EreignisFlag Then
                kAuf.EreignisFlag = False
                kAuftraege(I)(k) = kAuf
            End If
        Next

        ' Holds 21 elements; elements 0 to 19 are copied from the project, and the driver may
        ' write back into the array, element 9 being read after init.
        Dim KanalUT(20) As Short

        Dim b As String = ""

        Try

            ' Slot 8 always loads DRANETRA_0.dll, and only when RemoteName(8) is set. It is marked
            ' active without the element 9 check used for other channels.
            If I = 8 Then
                ' Überprüfen , ob DRANETRA 0 in diesem Projekt genutzt wird
                If Projekt.RemoteName(8).Length > 0 And Trim(Projekt.RemoteName(8)) <> "" Then

                    ' m_appPath must end with a path separator, because the name is joined on
                    ' without one.
                    b = m_appPath & "DRANETRA_" & "0" & ".dll"
                    Kanal_Info(I).DLLName = b

                    If System.IO.File.Exists(b) = True Then
                        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(b)

                        ' Every public, non-abstract type whose full name ends in DRANETRA_Type is
                        ' created and initialised in turn, so if there are several, the last one
                        ' is kept in RemoteKanal(8).
                        For Each ObjectType As System.Type In myAssembly.GetTypes()
                            If ObjectType.IsAbstract = True Then Continue For
                            If ObjectType.IsPublic = False Then Continue For
                            ' Suchen  nach DRANETRA_Type Objekten    
                            If Right(ObjectType.ToString, 13) = "DRANETRA_Type" Then

                                ' The new object must implement Schnittstellen.iDRANETRA_Type, or
                                ' the cast throws and the outer Catch reports it.
                                RemoteKanal(8) = CType(Activator.CreateInstance(myAssembly.GetType(ObjectType.ToString)), Schnittstellen.iDRANETRA_Type)
                                RemoteKanal(8).HostCallBack = CCallback

                                For A As Short = 0 To 19
                                    KanalUT(A) = Projekt.Kanal(I, A)
                                Next

                                ' Here, unlike in the path for other slots, element 9 is not
                                ' checked after init.
                                RemoteKanal(8).DRANETRA_INIT(8, KanalUT)
                                Kanal_Info(8).Aktiv = True
                                Kanal_Info(8).Vkk32B_HL = Vkk32B_HL(8)

                            End If
                        Next
                    Else
                        DebugMeldung("DRANETRA NOT FOUND!" & vbCrLf & b, 0)
                        Dim Fehler As New CFehlerVariablen

                        Fehler.VariableHinzufügen(" DRANETRA DLL ", b)
                        ' A missing file is reported through the error handler, and the channel
                        ' stays inactive.
                        Call CFehlerBehandlung.FehlerBehandeln(New Exception("Datei nicht gefunden"), "modGlobal:InitKanäle ", Fehler, True, False)


                    End If
                End If ' Fake DRANETRA 0

            Else
                Dim kan As Short
                ' The driver file name is built from this code in element 0, and code 0 means no
                ' driver, so the method stops here.
                kan = Projekt.Kanal(I, 0)
                If kan = 0 Then Exit Sub

                'Kanal Kompatibilitätstabelle
                If kan = Asc("9") Then
                    kan = Asc(")")
                    Projekt.Kanal(I, 0) = Asc(")")
                End If

                Dim v As Short

                ' Same translation for "@", which becomes ";", written back in the same way.
                If kan = Asc("@") Then
                    kan = Asc(";")
                    Projekt.Kanal(I, 0) = Asc(";")
                End If


                ' Element 7 decides the step for two codes: &HB gets 2 only when element 7 is 1,
                ' while &H19 gets 1 only when element 7 is 0. With element 7 set to 2, &HB gets 1
                ' and &H19 gets 2.
                Select Case kan
                    Case &H6, _
                        &H1E, _
                        &H23, _
                        &H25, _
                        &H28, _
                        &H2D, _
                        &H33, _
                        &H38, _
                        &H3B, _
                        &H40, _
                        &H41, _
                        &H47, _
                        &H48

                        Kanal_Info(I).OffsetSchritt = 2
                    Case &HB
                        If Projekt.Kanal(I, 7) = 1 Then
                            Kanal_Info(I).OffsetSchritt = 2
                        Else
                            Kanal_Info(I).OffsetSchritt = 1
                        End If

                    Case &H19
                        If Projekt.Kanal(I, 7) = 0 Then
                            Kanal_Info(I).OffsetSchritt = 1
                        Else
                            Kanal_Info(I).OffsetSchritt = 2
                        End If
                    Case Else
                        Kanal_Info(I).OffsetSchritt = 1
                End Select


                'Kanal Kompatibilitätstabelle
                Select Case kan
                    ' Prüfen , ob Vkk32B geschrieben wird
                    Case &H7
                        If Projekt.Kanal(I, 7) = 1 Then
                            Kanal_Info(I).Vkk32B_HL = True
                        End If

                    Case &HB
                        If Projekt.Kanal(I, 7) = 1 Then
                            Kanal_Info(I).Vkk32B_HL = True
                        End If


                    Case &HD

                    Case &H6, _
                        &H1E, _
                        &H23, _
                        &H25, _
                        &H28, _
                        &H2D, _
                        &H33, _
                        &H38, _
                        &H3B, _
                        &H40, _
                        &H41, _
                        &H47, _
                        &H48

                        Kanal_Info(I).Vkk32B_HL = True

                    Case &H5
                        Kanal_Info(I).Vkk32B_HL = True

                    Case Else
                        Try
                            ' Any other code takes the value Vkk32B_HL returns for this slot,
                            ' ignoring errors, and also refreshes slot 8 from Vkk32B_HL(8).
                            Kanal_Info(I).Vkk32B_HL = Vkk32B_HL(I)
                        Catch ex As Exception
                        End Try
                        Kanal_Info(8).Vkk32B_HL = Vkk32B_HL(8)

                End Select

                ' neustart verhindern ?
                Select Case kan
                    Case &H4D, &H4E
                        Kanal_Info(I).NeustartVerhindern = True
                    Case &H22B8
                        Kanal_Info(I).NeustartVerhindern = False
                    Case Else
                        Kanal_Info(I).NeustartVerhindern = False

                End Select

                Select Case kan

                    ' Code "Y" drops any write jobs still queued for this channel, under the
                    ' list's lock.
                    Case Asc("Y")
                        ' Schreibaufträge löschen
                        If Not Schreibauftrag(I) Is Nothing Then
                            If Schreibauftrag(I).Count > 0 Then
                                SyncLock Schreibauftrag(I)
                                    Schreibauftrag(I).Clear()
                                End SyncLock
                            End If
                        End If
                End Select
              
                ' The code is written in decimal, so &HF gives DRANETRA_15.dll. m_appPath must end with
                ' a path separator.
                b = m_appPath & "DRANETRA_" & kan.ToString & ".dll"
                'Bibliotheek s für DRANETRA laden
                If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                    ' Only code &HF has a CE-specific file, used when DRANETRA_15CE.dll exists.
                    If kan = &HF Then
                        Dim c As String = m_appPath & "DRANETRA_" & kan.ToString & "CE.dll"
                        If System.IO.File.Exists(c) Then
                            b = c
                        End If
                    End If
                Else

                    ' Off Windows CE, a "w" variant of the DLL is used when it exists, and an EXE
                    ' of the same number takes precedence over both.
                    Dim cw As String = m_appPath & "DRANETRA_" & kan.ToString & "w.dll"
                    If System.IO.File.Exists(cw) Then
                        b = cw
                    End If
                    If System.IO.File.Exists(m_appPath & "DRANETRA_" & kan.ToString & ".EXE") Then
                        b = m_appPath & "DRANETRA_" & kan.ToString & ".EXE"
                        ' Ein EXE-Treiber läuft als eigener Prozess: DRANETRA_Type_EXE startet ihn und tauscht die Aufträge über Shared Memory aus
                        Kanal_Info(I).DLLName = b
                        ' The EXE path sets up DRANETRA_Type_EXE and returns, so the DebugKanal
                        ' mask, the &HF job reset and the assembly search below do not apply to
                        ' it.
                        RemoteKanal(I) = New DRANETRA_Type_EXE
                        RemoteKanal(I).HostCallBack = CCallback
                        For v = 0 To 19
                            KanalUT(v) = Projekt.Kanal(I, v)
                        Next
                        Kanal_Info(I).InBearbeitung = False
                        RemoteKanal(I).DRANETRA_INIT(I, KanalUT)
                        ' As in the DLL path, an error code in element 9 leaves Aktiv and
                        ' NeustartNötig unchanged.
                        If KanalUT(9) = 0 Then
                            Kanal_Info(I).Aktiv = True
                            Kanal_Info(I).NeustartNötig = False
                        End If
                        Exit Sub
                    End If


                End If


                Kanal_Info(I).DLLName = b
                Dim Versuch As Integer = 1


                If System.IO.File.Exists(b) = True Then
                    ' LoadFrom with a path that was loaded before returns that same assembly, so a
                    ' re-init creates a new object from the same types.
                    Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(b)
                    If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 1, DLL , loading " & b)
                    If DRANETRA_LOG Then Write_DRANETRA_LOG(I + 1, b & " loaded..")
                    For Each ObjectType As System.Type In myAssembly.GetTypes()
                        If ObjectType.IsAbstract = True Then Continue For
                        If ObjectType.IsPublic = False Then Continue For
                        ' Suchen  nach DRANETRA_Type Objekten    
                        If Right(ObjectType.ToString, 13) = "DRANETRA_Type" Then


                            If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 2, DLL , create instance")

                            RemoteKanal(I) = CType(Activator.CreateInstance(myAssembly.GetType(ObjectType.ToString)), Schnittstellen.iDRANETRA_Type)
                            If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 2, DLL , setting callback")

                            Try
                                RemoteKanal(I).HostCallBack = CCallback
                            Catch ex As Exception
                                If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 2, DLL , ERROR setting callback " & ex.ToString)
                            End Try


                            Try
                                For v = 0 To 19
                                    KanalUT(v) = Projekt.Kanal(I, v)
                                Next
                                ' Keeps only bit 0 of element 19: 7 becomes 1 and 6 becomes 0.
                                If DebugKanal Then KanalUT(19) = KanalUT(19) And 1
                            Catch ex As Exception
                                If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 2, DLL , ERROR setting INIT Data for channel " & ex.ToString)
                            End Try

                            Try
                                DebugMeldung("Init DRANETRA(" & (I + 1).ToString & ") " & RemoteKanal(I).DRANETRA_Version, 0)
                                SysLog(11, "Init DRANETRA(" & (I + 1).ToString & ") " & RemoteKanal(I).DRANETRA_Version, 0, 0, [Global].BenutzerVerwaltung.Akt_Benutzer.Benutzername, "", "", "")
                            Catch ex As Exception
                            End Try

                            Try
                                Kanal_Info(I).InBearbeitung = False
                            Catch ex As Exception
                            End Try

                            Try
                                ' Bearbeitungsliste löschen auf EREIGNIS
                                Select Case kan
                                    ' For code &HF, every job is marked as not called and not
                                    ' triggered, and AuftragsListe = -1 makes the next
                                    ' VDF_Auffrischen pass start the list from 0.
                                    Case &HF
                                        Dim c As Integer = kAuftraege(I).Count

                                        Dim kAuf As New kAuftraege_Struct

                                        For k As Integer = 0 To c - 1
                                            kAuf = kAuftraege(I)(k)
                                            If kAuf.EreignisFlag Or kAuf.Wurdeaufgerufen Then
                                                kAuf.EreignisFlag = False
                                                kAuf.Wurdeaufgerufen = False
                                                kAuftraege(I)(k) = kAuf
                                            End If

                                        Next
                                        Kanal_Info(I).AuftragsListe = -1
                                End Select
                            Catch ex As Exception
                            End Try
                            If DRANETRA_LOG Then Write_DRANETRA_LOG(I + 1, "DRANETRA Init")

                            If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 3, DLL , try init")

                            ' Exceptions from DRANETRA_INIT are only logged. Activation below depends
                            ' only on element 9, so an init that throws but leaves it at 0 still
                            ' marks the channel active.
                            Try
                                RemoteKanal(I).DRANETRA_INIT(I, KanalUT)
                            Catch ex As Exception
                                If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 3, DLL ,  ERROR init " & ex.ToString)
                            End Try

                            If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 3, DLL ,  init done ")

                            ' The driver reports init errors through element 9 of the array passed
                            ' to DRANETRA_INIT. A non-zero value leaves Aktiv and NeustartNötig as they
                            ' were.
                            If KanalUT(9) <> 0 Then

                                DebugMeldung("DRANETRA(" & (I + 1).ToString & ") Error Report " & KanalUT(9).ToString, 0)
                                If DRANETRA_LOG Then Write_DRANETRA_LOG(I + 1, "DRANETRA Error during Init")

                            Else
                                Kanal_Info(I).Aktiv = True
                                Kanal_Info(I).NeustartNötig = False
                                ' keine Fehler in DRANETRA Init
                            End If
                        End If

                    Next
                Else
                    ' Without the file, the channel only gets a debug message and keeps its
                    ' previous Aktiv value.
                    DebugMeldung("DRANETRA " & b & " not found !", 0)
                End If

            End If


        Catch ex As Exception
            ' The Catch handles errors from loading the assembly, from the type search and from
            ' the structural setup; most driver calls have their own Try blocks above.
            If Write_DRANETRA_Init_LOG_Flag = True Then Write_DRANETRA_Init_LOG(I + 1, " Init Kanäle Stage 4, ERROR " & ex.ToString)
            Dim Fehler As New CFehlerVariablen

            Fehler.VariableHinzufügen(" DRANETRA DLL ", b)
            Fehler.VariableHinzufügen(" Error ", ex.ToString)

            Call CFehlerBehandlung.FehlerBehandeln(ex, "modGlobal:InitKanäle ", Fehler, True, True)
        End Try
    End Sub

#End Region

#Region "Script"
    ' Projektordner auf Scritps durchsuchen und laden
    Public Function LoadScripte() As Integer
        ' laden von Scripten aus Map \\PROJECT

        Dim ScriptName As String = ""

        Try
            ' der Konverter schreibt Name.SCC: Endung ohne Groß-/Kleinschreibung
            Dim Scriptliste() As String = Array.FindAll(Directory.GetFiles(m_ProjectFolder), Function(d) LCase(Path.GetExtension(d)) = ".scc")
            Dim cnt As Integer
            Dim cntabbruch As Boolean


            cntabbruch = False
            ' cntabbruch is checked only between files, so all matching types of the current file
            ' still load once the limit is passed.
            For Each ScriptName In Scriptliste
                If cntabbruch = False Then
                    ' aus den Bytes geladen: nach ScriptUpdate kommt eine geänderte Datei desselben
                    ' Namens zum Zuge (LoadFrom gäbe die schon geladene Assembly zurück)
                    Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(File.ReadAllBytes(ScriptName))
                    ' Only public, non-abstract types whose full name ends in CScript are used;
                    ' other types in the assembly are ignored.
                    For Each ObjectType As System.Type In myAssembly.GetTypes()
                        If ObjectType.IsAbstract = True Then Continue For
                        If ObjectType.IsPublic = False Then Continue For

                        ' Suchen  nach IScript Objekten    
                        If Right(ObjectType.ToString, 7) = "CScript" Then
                            cnt = cnt + 1
                            ' Slots start at 1 and element 0 is not filled here: with two scripts,
                            ' Scripte has three elements and 1 and 2 are used.
                            ReDim Preserve Scripte(0 To cnt)
                            ' Each script is given the shared host objects before it is stored;
                            ' its Name holds the full file path.
                            Scripte(cnt).Script = CType(Activator.CreateInstance(myAssembly.GetType(ObjectType.ToString)), ScriptingInterfaces.Lannetec.IScript)
                            Scripte(cnt).Script.VDF = cScriptVdf
                            Scripte(cnt).Script.CALROZO = cScriptCALROZO
                            Scripte(cnt).Script.DEBUG = cScriptDebug

                            Scripte(cnt).Script.VISAMVB = cScriptVISAMVB

                            Scripte(cnt).Script.Name = ScriptName
                            ' The limit is checked after the store, so loading stops only once cnt
                            ' is above ScriptAnzahlMax.
                            If cnt > ScriptAnzahlMax Then cntabbruch = True
                        End If
                    Next

                End If

            Next

            ' Projekt.Scripte (Skripte ein) zählt ab hier die geladenen Skripte
            If Projekt.Scripte > 0 Then Projekt.Scripte = cnt
            ' The number of scripts loaded; on an exception the message box appears and the
            ' Integer default 0 is returned.
            Return cnt

        Catch ex As Exception
            ' The message shows the file being loaded when the error happened, so the user can see
            ' which script failed.
            MsgBox(sLocale(26) & vbCrLf & vbCrLf & "'" & ScriptName.ToString & "'" & vbCrLf & vbCrLf & ex.ToString)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' ScriptUpdate (ReloadScript): ist die Skriptschleife zu Ende, werden die Skripte neu aus dem
    ''' Projektordner geladen und laufen wieder, im eigenen Thread bei VB_Engine_Threaded=1.
    ''' </summary>
    Public Sub SkripteNeuLaden()
        ' While the script thread is still running nothing is reloaded, and ReloadScript stays
        ' set.
        If SC_Thread IsNot Nothing AndAlso SC_Thread.IsAlive Then Exit Sub
        LoadScripte()
        ReloadScript = False
        ' A new thread is started only in threaded mode and only when at least one script was
        ' loaded.
        If ScriptEngine_Threaded AndAlso Projekt.Scripte > 0 Then SkripteStarten()
    End Sub

    ''' <summary>
    ''' Starts a new script thread on every call and does not check for one already running;
    ''' SkripteNeuLaden does that check before it calls here.
    ''' </summary>
    Public Sub SkripteStarten()
        SC_Thread = New Threading.Thread(AddressOf Thread_Scripte_Ausführen)
        SC_Thread.Priority = Threading.ThreadPriority.Lowest
        ' A background thread does not keep the process alive when the application closes.
        SC_Thread.IsBackground = True
        SC_Thread.Start()
    End Sub
#End Region

#Region "IV_Texte"
    ''' <summary>
    ''' Stores a text under the key "NR:LanguageID", for example "12:1" for number 12 in language 1,
    ''' and returns False if the hash throws.
    ''' </summary>
    Public Function SetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean

        Try
            Dim KeyText As String = NR.ToString & ":" & LanguageID.ToString

            InfoTextHash(KeyText) = FieldText
            Return True
        Catch
            Return False
        End Try

    End Function

    Public Function GetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer) As String

        Dim KeyText As String = NR.ToString & ":" & LanguageID.ToString

        ' Uses the same "NR:LanguageID" key format that LoadInfotext reads from the file.
        GetInfotext = InfoTextHash(KeyText)

        ' A text that is Nothing or empty comes back as a single space.
        If GetInfotext = vbNullString Then
            GetInfotext = " "
        End If

    End Function

    ''' <summary>
    ''' Replaces the info texts with those in the file and returns how many entries the hash holds
    ''' afterwards; a missing file returns False, which is 0 as Long.
    ''' </summary>
    Public Function LoadInfotext(ByVal Filename As String) As Long

        If System.IO.File.Exists(Filename) Then
            Dim swUniWrite As StreamReader


            ' The file is read as UTF-16 when IsUniCode reports it so, and otherwise with the
            ' system's default code page.
            If IsUniCode(Filename) Then
                swUniWrite = New StreamReader(Filename, System.Text.Encoding.Unicode)
            Else
                swUniWrite = New StreamReader(Filename, System.Text.Encoding.Default)
            End If

            ' This Try has only a Finally, so any exception during the read still closes the
            ' reader and then reaches the caller, with the hash holding the lines added so far.
            Try
            Dim s As String = " "

            If Not InfoTextHash Is Nothing Then
                InfoTextHash.Clear()
            End If

            ' s starts as a non-Nothing string so the loop runs at least once; the final ReadLine
            ' gives Nothing, which Trim turns into an empty string, and Continue Do then goes back
            ' to the test that ends the loop.
            Do Until s Is Nothing ' liest bis file end
                s = swUniWrite.ReadLine

                If Trim(s) = "" Then Continue Do
                Dim c As Integer
                ' key lesen
                c = InStr(s, ":")
                If c > 0 Then
                    ' The key ends at the second colon and the text is everything after it,
                    ' further colons included: "12:1:Pump: on" gives key "12:1" and text "Pump:
                    ' on". A line with fewer than two colons is skipped.
                    c = InStr(c + 1, s, ":")
                    If c > 0 Then

                        Dim sdata As String = Microsoft.VisualBasic.Right(s, (Len(s) - c))
                        Dim sKey As String = Microsoft.VisualBasic.Left(s, c - 1)
                        InfoTextHash.Add(sKey, sdata)
                    End If
                End If
                c = 0
            Loop
            Finally
                swUniWrite.Close()
            End Try
            Return InfoTextHash.Count
        Else
            ' nur ausgabe

        End If

        Return False

    End Function
#End Region

#Region "Variablen Texte"
    ''' <summary>
    ''' Same "NR:LanguageID" scheme as SetInfotext, applied to the field text hash FTextHash.
    ''' </summary>
    Public Function SetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean

        Try
            Dim KeyText As String = NR.ToString & ":" & LanguageID.ToString
            FTextHash(KeyText) = FieldText
            Return True
        Catch
            Return False
        End Try

    End Function

    Public Function GetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer) As String

        Dim KeyText As String = NR.ToString & ":" & LanguageID.ToString

        ' A text that is Nothing or empty comes back as a single space, as in GetInfotext.
        GetFieldtext = FTextHash(KeyText)

        If GetFieldtext = vbNullString Then
            GetFieldtext = " "
        End If

    End Function

#End Region


End Module
