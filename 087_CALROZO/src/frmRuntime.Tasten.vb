' Handles keyboard input for the runtime form and builds some of its controls from project data.
' On key release, Escape closes the form, hides an open table or asks whether to quit. Tab and the
' arrow keys move AktuellesEingabeFeld between input fields, and Enter and hotkeys click the
' control whose Feldnummer matches. Alt plus a digit opens helper windows. GetProtokollbilder
' reads up to 16 log pages from paired FELDB/FELDE files in m_ProjectFolder, turns each 316-byte
' field record into a control and stores the page in Protokollierung.Bilder. The remaining members
' copy message settings into the global message system, keep the numbered container list and build
' chart controls.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing
Imports System.Collections
Imports System.IO
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form
#Region "Declarations"
#Region "Friend variables"
#End Region
#Region "Private variables"
#End Region
#End Region
#Region "Variablen / Konstanten"
#End Region
    ''' <summary>
    ''' Runs in stages on every key release. Escape is handled first, then Tab, then Enter, the
    ''' arrows and Alt+digit, and last the hotkey list. Once Key_bearbeitet is set, the hotkey stage
    ''' is skipped. Escape does not leave the method after its own handling, so it still reaches the
    ''' hotkey stage. Any exception is swallowed by the outer Catch, so a failing key simply has no
    ''' further effect.
    ''' </summary>
    Private Sub frmRuntime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' In picture-in-picture mode, Escape only closes this form and never asks whether
                ' to quit.
                If Me.m_bBildImBild Then
                    'Container Listen-Feld mit ESC zuklappen
                    Me.Close()
                Else
                    Dim add_ButtonDialog As Boolean
                    Dim ctl As Control
                    add_ButtonDialog = False

                    ' Only the first visible table in display mode that belongs to the current
                    ' field is hidden. That uses up the Escape, so the quit question is not shown
                    ' in the same keystroke.
                    For Each ctl In Me.Controls
                        If TypeOf ctl Is CTabelle Then
                            'Geöffnete Tabelle schliesen
                            If CType(ctl, CTabelle).Feldnummer = Me.AktuellesEingabeFeld Then
                                If CType(ctl, CTabelle).Visible Then
                                    If CType(ctl, CTabelle).Modus = CTabelle.Modes.Anzeige Then
                                        CType(ctl, CTabelle).Visible = False
                                        CType(ctl, CTabelle).Invalidate()
                                        CType(ctl, CTabelle).Update()
                                        Me.Invalidate()
                                        Me.Update()

                                        add_ButtonDialog = True
                                        ' After the table is hidden, no input field is selected
                                        ' (-1). A later Tab therefore starts again from index 0,
                                        ' or from the last field with Shift.
                                        Me.AktuellesEingabeFeld = -1
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The quit question only appears when no table was closed and MN2 is off.
                    ' Answering Yes only sets BeendenFlag; the actual shutdown happens wherever
                    ' that flag is checked.
                    If add_ButtonDialog = False Then
                        'ESC-Abfrage überspringen wenn MN2 aktiv ist
                        If Not CALROZO.MN2 Then
                            Dim Result As Integer
                            Result = MsgBox("OL-Test beenden(Quit Now) ?", MsgBoxStyle.YesNo, "CALLARO")
                            If Result = MsgBoxResult.Yes Then 'User chose Yes.
                                'MDIChildren schliessen, da ansonsten ein unsauberes Beenden eintritt.
                                BeendenFlag = True ' End
                            End If 'Result = MsgBoxResult.Yes
                        End If
                    End If
                End If
            End If
            ' The method only returns early here when there are neither input fields nor hotkeys.
            ' With hotkeys alone, the hotkey stage below still runs.
            If Me.Eingabefeldliste.Count = 0 Then
                If Me.HotKeyListe.Count = 0 Then Exit Sub
            End If

            ' The previous field is only captured when the index lies within the list. It is later
            ' used as the guard before the open-table check.
            If Me.AktuellesEingabeFeld > -1 AndAlso Me.AktuellesEingabeFeld < Me.Eingabefeldliste.Count Then
                m_FeldAlt = CType(Me.Eingabefeldliste.GetByIndex(Me.AktuellesEingabeFeld), EingabeFeldType)
            End If

            Dim Key_bearbeitet As Boolean
            Key_bearbeitet = False

            Select Case e.KeyCode
                'Nextfelt TAB
                'nächstes Feld in Aufwärtsrichtung anwählen
                Case Keys.Tab
                    ' Before moving on, Tab hides an open display-mode table of the current field,
                    ' in the same way as Escape. Unlike Escape, it keeps the field selected so the
                    ' wrap-around below starts from it.
                    Dim ctl3 As Control
                    For Each ctl3 In Me.Controls
                        If TypeOf ctl3 Is CTabelle Then
                            'Geöffnete Tabelle schliesen
                            If CType(ctl3, CTabelle).Feldnummer = Me.AktuellesEingabeFeld Then
                                If CType(ctl3, CTabelle).Visible Then
                                    If CType(ctl3, CTabelle).Modus = CTabelle.Modes.Anzeige Then
                                        CType(ctl3, CTabelle).Visible = False
                                        CType(ctl3, CTabelle).Invalidate()
                                        CType(ctl3, CTabelle).Update()
                                        Me.Invalidate()
                                        Me.Update()
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The index wraps in both directions. With 5 fields, Tab from index 4 gives 5,
                    ' which wraps to 0. Shift+Tab from 0 gives -1, which wraps to 4. From -1
                    ' (nothing selected), Tab gives 0, and Shift+Tab gives -2, which wraps to 4.
                    If Me.Eingabefeldliste.Count > 1 Then
                        Dim New_NextFeld As Integer
                        New_NextFeld = Me.AktuellesEingabeFeld
                        If e.Shift Then
                            New_NextFeld -= 1
                        Else
                            New_NextFeld += 1
                        End If

                        If New_NextFeld > (Me.Eingabefeldliste.Count - 1) Then
                            New_NextFeld = 0
                        End If

                        If New_NextFeld < 0 Then
                            New_NextFeld = Me.Eingabefeldliste.Count - 1
                        End If
                        ' The wrapped list index is converted by EingabeFeldIndex2NR before it is
                        ' stored as the current field.
                        Me.AktuellesEingabeFeld = EingabeFeldIndex2NR(New_NextFeld)
                    Else

                    End If
                    ' Tab counts as handled even with one field or none, so it never reaches the
                    ' hotkey stage.
                    Key_bearbeitet = True
                Case Else

            End Select

            ' geöffneteTabelle becomes True whenever the current field belongs to a CTabelle,
            ' whether that table is visible or not. Enter and the arrow keys then leave field
            ' selection alone.
            Dim geöffneteTabelle As Boolean
            geöffneteTabelle = False
            ' The plain And evaluates all three conditions. The current field must be at least 0,
            ' because GetByIndex is called with it on the next line.
            If Me.m_FeldAlt.Index >= 0 And Me.Controls.Count > Me.m_FeldAlt.Index And Me.AktuellesEingabeFeld > -1 Then
                Me.m_FeldEingabe = CType(Me.Eingabefeldliste.GetByIndex(Me.AktuellesEingabeFeld), EingabeFeldType)

                Dim ctl2 As Control
                For Each ctl2 In Me.Controls
                    If TypeOf ctl2 Is CSteuerelement Then
                        Dim ctrl As CSteuerelement
                        ctrl = CType(ctl2, CSteuerelement)
                        If ctrl.Feldnummer = Me.m_FeldEingabe.NR Then
                            If TypeOf ctrl Is CTabelle Then
                                geöffneteTabelle = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            Select Case e.KeyCode
                Case Keys.Enter
                    'Wahl des Eingabefeldes
                    '--------------------------
                    If geöffneteTabelle Then
                        Exit Select
                    End If

                    If Me.AktuellesEingabeFeld > -1 Then
                        Me.m_FeldEingabe = CType(Me.Eingabefeldliste.GetByIndex(Me.AktuellesEingabeFeld), EingabeFeldType)
                        Dim ctl1n As Control
                        ' The controls searched for Enter come from fr, not from Me. Only the
                        ' first CSteuerelement with the current field's number is acted on.
                        For Each ctl1n In fr.Controls
                            If TypeOf ctl1n Is CSteuerelement Then
                                Dim ctrl As CSteuerelement
                                ctrl = CType(ctl1n, CSteuerelement)
                                If ctrl.Feldnummer = Me.m_FeldEingabe.NR Then
                                    ' A CTaster gets its key-specific TasterOff_Key; any other
                                    ' control gets a simulated click. A disabled control does
                                    ' nothing, but the key still counts as handled.
                                    If TypeOf ctrl Is CTaster Then 'Taster
                                        Dim tast As CTaster
                                        tast = CType(ctl1n, CTaster)
                                        If tast.Enabled Then
                                            tast.TasterOff_Key()
                                        End If
                                    Else 'Alle anderen Controls
                                        If ctrl.Enabled Then
                                            ctrl.RaiseOnClick()
                                        End If
                                    End If
                                    Key_bearbeitet = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                Case Keys.Up
                    ' Feld_Move_Cursor takes a direction code: 4 for up, 2 for down, 3 for left
                    ' and 1 for right. A result of -1 means there is no field in that direction,
                    ' so the key stays unhandled and falls through to the hotkeys.
                    If Not geöffneteTabelle Then
                        Dim NeueZelle As Integer = -1
                        NeueZelle = Feld_Move_Cursor(4)
                        If NeueZelle > -1 Then
                            Me.AktuellesEingabeFeld = NeueZelle
                            Key_bearbeitet = True
                        End If

                    Else
                        Key_bearbeitet = True
                    End If

                Case Keys.Down
                    If Not geöffneteTabelle Then
                        Dim NeueZelle As Integer = -1
                        NeueZelle = Feld_Move_Cursor(2)
                        If NeueZelle > -1 Then
                            Me.AktuellesEingabeFeld = NeueZelle
                            Key_bearbeitet = True
                        End If

                    Else
                        Key_bearbeitet = True
                    End If

                Case Keys.Left
                    If Not geöffneteTabelle Then
                        Dim NeueZelle As Integer = -1
                        NeueZelle = Feld_Move_Cursor(3)
                        If NeueZelle > -1 Then
                            Me.AktuellesEingabeFeld = NeueZelle
                            Key_bearbeitet = True
                        End If

                    Else
                        Key_bearbeitet = True
                    End If

                Case Keys.Right
                    If Not geöffneteTabelle Then
                        Dim NeueZelle As Integer = -1
                        NeueZelle = Feld_Move_Cursor(1)
                        If NeueZelle > -1 Then
                            Me.AktuellesEingabeFeld = NeueZelle
                            Key_bearbeitet = True
                        End If

                    Else
                        Key_bearbeitet = True
                    End If
                Case Keys.D1, Keys.NumPad1
                    ' Alt+1 and Alt+2 open a new info or status window on every press, with no
                    ' check for one already open.
                    If e.Alt Then
                        Dim frmInfo As New frmVerInfo
                        frmInfo.Show()
                        Key_bearbeitet = True
                    End If
                Case Keys.D2, Keys.NumPad2
                    If e.Alt Then
                        Dim frmOnlineStatusFenster As New frmOnlineStatus
                        frmOnlineStatusFenster.Show()
                        Key_bearbeitet = True
                    End If
                Case Keys.D3, Keys.NumPad3
                    If e.Alt Then
                        'Benutzerliste
                        fr.OnBenutzerClick()
                        Key_bearbeitet = True
                    End If
                Case Keys.D4, Keys.NumPad4
                    If e.Alt Then
                        ' Errors from the hard copy are swallowed. Key_bearbeitet then stays False
                        ' and the hotkey stage runs for Alt+4.
                        Try
                            Dim dr As New SCRIPTHost.CVOK
                            dr.Hardcopy(0, 0, -1, -1)
                            dr = Nothing
                            Key_bearbeitet = True
                        Catch ex As Exception

                        End Try
                    End If
                Case Keys.D5, Keys.NumPad5
                    If e.Alt Then
                        'Meldeliste
                        If Not glbMeldeListeFensterOffen Then
                            glbMeldeListeFensterOffen = True
                            Dim frm As New frmMeldungsliste
                            glbfrmMeldungsliste = frm
                            frm.Show()
                            Key_bearbeitet = True
                        Else
                            Try
                                If Not glbfrmMeldungsliste Is Nothing Then
                                    glbfrmMeldungsliste.BringToFront()
                                    glbfrmMeldungsliste.Show()
                                    Key_bearbeitet = True
                                End If
                            Catch

                            End Try
                        End If
                    End If
            End Select
            If Key_bearbeitet Then Exit Sub

#Region "HotKeys"
            If Me.HotKeyListe.Count > 0 Then
                Dim idx As Integer
                Dim Hotkey As Hotkey
                ' Each hotkey is checked in list order. The loop ends at the first CTaster that
                ' matches, or at the first enabled other control that matches.
                For idx = 0 To Me.HotKeyListe.Count - 1
                    Hotkey = CType(Me.HotKeyListe(idx), Hotkey)
                    Dim Modifier_Passed As Boolean = False
                    Dim KeyCode_Passed As Boolean = False
                    Select Case Hotkey.Modifier
                        ' A hotkey without a modifier only matches when Alt, Ctrl and Shift are
                        ' all up. A hotkey with a modifier only requires that one key, so a Ctrl
                        ' hotkey also matches Ctrl+Shift.
                        Case hkModifier.Unbenutzt
                            Modifier_Passed = True
                            If e.Alt Or e.Control Or e.Shift Then
                                Modifier_Passed = False
                            End If
                        Case hkModifier.Alt
                            If e.Alt Then Modifier_Passed = True
                        Case hkModifier.Ctrl
                            If e.Control Then Modifier_Passed = True
                        Case hkModifier.Shift
                            If e.Shift Then Modifier_Passed = True

                    End Select

                    If Modifier_Passed Then
                        ' Hotkey.Key is compared as a Keys value, so it must hold the Windows
                        ' Forms key code.
                        If e.KeyCode = CType(Hotkey.Key, Keys) Then KeyCode_Passed = True
                        If KeyCode_Passed Then
                            Dim AufrufendenControl As Integer = -1
                            Dim i As Integer
                            Dim SteuerElement As CSteuerelement
                            ' The target is the first CSteuerelement in Me.Controls whose
                            ' Feldnummer equals the hotkey's FeldNr. If none exists, the hotkey is
                            ' silently ignored.
                            For i = 0 To Me.Controls.Count - 1
                                If TypeOf Me.Controls.Item(i) Is CSteuerelement Then
                                    SteuerElement = CType(Me.Controls.Item(i), CSteuerelement)
                                    If SteuerElement.Feldnummer = Hotkey.FeldNr Then
                                        AufrufendenControl = i
                                        Exit For
                                    End If
                                End If
                            Next
                            If AufrufendenControl > -1 Then
                                If TypeOf Me.Controls.Item(AufrufendenControl) Is CTaster Then
                                    Dim tast As CTaster
                                    tast = CType(Me.Controls.Item(AufrufendenControl), CTaster)
                                    ' A matching CTaster ends the loop even when disabled. A
                                    ' disabled control of another kind does not end it, so later
                                    ' hotkeys for the same key can still fire.
                                    If tast.Enabled Then
                                        tast.TasterOff()
                                        Me.AktuellesEingabeFeld = tast.Feldnummer
                                    End If

                                    Exit For
                                Else 'Keine Taster
                                    If CType(Me.Controls.Item(AufrufendenControl), CSteuerelement).Enabled Then
                                        CType(Me.Controls.Item(AufrufendenControl), CSteuerelement).RaiseOnClick()
                                        Me.AktuellesEingabeFeld = CType(Me.Controls.Item(AufrufendenControl), CSteuerelement).Feldnummer
                                        Exit For
                                    End If

                                End If
                            End If
                        End If
                    Else 'Die Tastenkombination verschwindet mit dem Loslassen des Tasters.
                        ' This branch runs for every hotkey whose modifier is not held, whatever
                        ' key was released. So it calls TasterOff on each enabled button bound to
                        ' such a hotkey, and does not stop the loop.
                        Dim AufrufendenControl As Integer = -1
                        Dim i As Integer
                        Dim SteuerElement As CSteuerelement
                        For i = 0 To Me.Controls.Count - 1
                            If TypeOf Me.Controls.Item(i) Is CSteuerelement Then
                                SteuerElement = CType(Me.Controls.Item(i), CSteuerelement)
                                If SteuerElement.Feldnummer = Hotkey.FeldNr Then
                                    AufrufendenControl = i
                                    Exit For
                                End If
                            End If
                        Next
                        If AufrufendenControl > -1 Then
                            If TypeOf Me.Controls.Item(AufrufendenControl) Is CTaster Then
                                Dim tast As CTaster
                                tast = CType(Me.Controls.Item(AufrufendenControl), CTaster)
                                If tast.Enabled Then
                                    tast.TasterOff()
                                End If
                            Else 'Keine Taster
                            End If
                        End If
                    End If
                Next

            End If
#End Region

        Catch
        End Try
    End Sub
#Region "EventHandler"
    ''' <summary>
    ''' Wires the status bar's password button to OnBenutzerClick. When the project's message system
    ''' is on, it also copies the project's message addresses into [Global].MeldeSystem.
    ''' </summary>
    Public Sub AddEventHandler()
        AddHandler m_statusleiste.OnPasswortVerwaltungClick, AddressOf OnBenutzerClick
        ' Den Benutzer-Knopf zeigt die Statusleiste, wenn das Projekt die Passwortverwaltung einschaltet
        m_statusleiste.MyBenutzerverwaltung = (Projekt.PasswortVerwaltung = enuPasswort.Aktiv)
        Try
            ' Melde = 1 switches the message system on. If any assignment fails, the Catch resets
            ' Melde to 0, so later code treats messages as off.
            If Projekt.Melde = 1 Then
                [Global].MeldeSystem.Meldebits = Projekt.MeldeBits_PV
                [Global].MeldeSystem.Rückmeldebits = Projekt.MeldeRückmeldung_PV
                [Global].MeldeSystem.Quittungsbits = Projekt.MeldeQuittierung_PV
                [Global].MeldeSystem.PV_Akustikmeldung = Projekt.MeldeAkustikMeldung_PV
                [Global].MeldeSystem.PV_Bildmeldung = Projekt.MeldeBildMeldung_PV
                [Global].MeldeSystem.PV_Sammelmeldung = Projekt.MeldeSammelMeldung_PV
                [Global].MeldeSystem.Sammelmeldung_Von = Projekt.MeldeSammelVon
                [Global].MeldeSystem.Sammelmeldung_Bis = Projekt.MeldeSammelBis
            End If

        Catch ex As Exception
            Dim msg As String
            Projekt.Melde = 0
            msg = ex.ToString
            Dim tmpKlasse As New CFehlerVariablen
            'Error-Handling
            CFehlerBehandlung.FehlerBehandeln(ex, "frmRuntime_Load, Initialisierung Meldesystem", tmpKlasse, False, False)
        Finally

        End Try
    End Sub
#End Region
#Region "Protokollbilder"
    ''' <summary>
    ''' Runs only when logging is on and the control word has a bit count above 0. Each of the 16
    ''' pages whose bit is set is rebuilt from its FELDB field records and FELDE extra data and then
    ''' replaces the old entry in Protokollierung.Bilder. A page whose FELDB file is missing is
    ''' switched off in every mask.
    ''' </summary>
    Public Sub GetProtokollbilder()
        Dim frLB As System.IO.FileStream
        Try
            ' Protok4 holds the control word address in this order: group, PV, offset, bit count.
            ' A bit count of 0 disables all log pages.
            If Projekt.Proto = 1 And Projekt.Protok4(3) > 0 Then
                Dim pvadresse As PVADR
                pvadresse = New PVADR()
                pvadresse.GR = Projekt.Protok4(0)
                pvadresse.PV = Projekt.Protok4(1)
                pvadresse.Offset = Projekt.Protok4(2)
                pvadresse.BitAnzahl = Projekt.Protok4(3)
                Protokollierung.Steuerwort = pvadresse

                'Hier werden für jedes aktivierte Protokollbild die Felder anhand ihrer Texte zusammengebaut!
                Dim FeldCounter As Integer
                ' Bit n of the Protok5 masks stands for page n. A page counts as active if its bit
                ' is set in any of masks 0, 1, 2, 4 or 6. Mask 3 only decides whether the page is
                ' marked for refreshing.
                For FeldCounter = 0 To 15
                    'Prüfen ob Protokollfeld aktiv ist
                    If IsBit16(Projekt.Protok5(4) Or Projekt.Protok5(1) Or Projekt.Protok5(2) Or Projekt.Protok5(0) Or Projekt.Protok5(6), CType(FeldCounter, Byte)) Then
                        Dim FeldNummer As Integer
                        Dim xBitzeile As Int16
                        ' The page's position (FeldCounter) and its file number are different.
                        ' Protok1 maps the position to the zero-based number used in the file
                        ' names below.
                        FeldNummer = Projekt.Protok1(FeldCounter)
                        xBitzeile = Projekt.Protok5(3)
                        Dim sFilename As String
                        ' File names carry the one-based page number in three digits: FeldNummer 4
                        ' gives "FELDB005" and "FELDE005".
                        sFilename = m_ProjectFolder & "FELDB" & (FeldNummer + 1).ToString("D3")
                        ' Errors while building one page are caught per page.
                        ' Protokollierung.Bilder then keeps that page's previous entry, and the
                        ' remaining pages still load.
                        If File.Exists(sFilename) Then
                            Dim frE As System.IO.FileStream = Nothing
                            Try
                                Dim pb As CProtokollbild
                                Dim ResourcePath As String

                                pb = New CProtokollbild()
                                pb.Bildnummer = FeldNummer
                                'Bild laden, analysieren und erzeugen
                                frLB = New System.IO.FileStream(sFilename, IO.FileMode.Open, IO.FileAccess.Read)
                                ' The whole FeldB file is copied into plb and the fields are
                                ' parsed from the memory stream plbs. This is why the file itself
                                ' is closed right after reading.
                                Dim plb(CInt(frLB.Length - 1)) As Byte
                                Try
                                    frLB.Read(plb, 0, CInt(frLB.Length))
                                Finally
                                    frLB.Close()
                                End Try

                                ResourcePath = m_ProjectFolder & "FELDE" & (FeldNummer + 1).ToString("D3")

                                'Liste der Felder anlegen
                                Dim strFileToRead As String
                                Dim connected As Boolean
                                Dim streamLength As Long = 0
                                strFileToRead = ResourcePath
                                connected = False
                                streamLength = 0


                                ' The FELDE file is optional. Without it, every record gets zeros
                                ' for the extra values reset at the top of the field loop.
                                If System.IO.File.Exists(strFileToRead) = True Then
                                    connected = True

                                End If
                                If connected Then
                                    frE = System.IO.File.OpenRead(strFileToRead)
                                    streamLength = frE.Length
                                End If

                                ' FELDB holds one 316-byte record per field, so a 3160-byte file
                                ' gives 10 fields with indices 0 to 9.
                                ReDim pb.Felder(CInt(plb.Length / 316) - 1)

                                Dim plbs As IO.MemoryStream
                                ' The same MemoryStream is handed to FeldDateiZuordnen on every
                                ' pass, so its position carries over from one call to the next.
                                plbs = New System.IO.MemoryStream(plb)

                                Dim Feldtabellen As StructFieldFontEx()
                                Dim IDX As Integer = 0
                                Dim ctl As [Global].CControl
                                Dim anzeigefelder As Integer = CInt(plb.Length / 316)
                                Dim LayerNR As Byte
                                Dim Rounded As Byte
                                Dim Effect As Byte
                                Dim statusGr As Byte
                                Dim statusPV As Byte
                                Dim statusOffset As Byte
                                Dim statusBitanzahl As Int16
                                Dim Bildoffsetverwenden As Int16
                                Dim BildOffset_GR As Byte
                                Dim BildOffset_PV As Byte
                                Dim BildOffset_Array As Integer
                                Dim ContainerNR As Integer
                                ' Each field's FELDE data is a 128-byte block starting at idx *
                                ' 128, and byte 0 of the block is not read. For idx 2 the block
                                ' starts at 256: LayerNR is read at 257 and ContainerNR at
                                ' 273-274.
                                For idx = 0 To anzeigefelder - 1
                                    LayerNR = 0
                                    Rounded = 0
                                    Effect = 0
                                    statusGr = 0
                                    statusPV = 0
                                    statusOffset = 0
                                    statusBitanzahl = 0
                                    If connected Then
                                        Dim streamPosition As Long
                                        streamPosition = (idx * 128) + 1
                                        ' Each value is only read if it lies fully inside the
                                        ' file. One byte needs position < length, two bytes need
                                        ' position < length - 1, and four bytes need position <
                                        ' length - 3.
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            LayerNR = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 2
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            Rounded = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 3
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            Effect = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 4
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            statusGr = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 5
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            statusPV = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 6
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            statusOffset = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 7
                                        If streamPosition < streamLength - 1 Then
                                            Dim b(1) As Byte
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            b(0) = CType(frE.ReadByte, Byte)
                                            b(1) = CType(frE.ReadByte, Byte)
                                            ' Multi-byte values are decoded with BitConverter, so
                                            ' they follow the machine's byte order, which is
                                            ' little-endian on usual Windows hardware.
                                            statusBitanzahl = BitConverter.ToInt16(b, 0)
                                            b = Nothing
                                        End If

                                        streamPosition = (idx * 128) + 9
                                        If streamPosition < streamLength - 1 Then
                                            Dim b(1) As Byte
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            b(0) = CType(frE.ReadByte, Byte)
                                            b(1) = CType(frE.ReadByte, Byte)
                                            Bildoffsetverwenden = BitConverter.ToInt16(b, 0)
                                            b = Nothing
                                        End If
                                        streamPosition = (idx * 128) + 11
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            BildOffset_GR = CType(frE.ReadByte, Byte)
                                        End If
                                        streamPosition = (idx * 128) + 12
                                        If streamPosition < streamLength Then
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            BildOffset_PV = CType(frE.ReadByte, Byte)
                                        End If

                                        streamPosition = (idx * 128) + 13
                                        If streamPosition < streamLength - 3 Then
                                            Dim b(3) As Byte
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            b(0) = CType(frE.ReadByte, Byte)
                                            b(1) = CType(frE.ReadByte, Byte)
                                            b(2) = CType(frE.ReadByte, Byte)
                                            b(3) = CType(frE.ReadByte, Byte)

                                            BildOffset_Array = BitConverter.ToInt32(b, 0)
                                            b = Nothing

                                        End If
                                        streamPosition = (idx * 128) + 17
                                        If streamPosition < streamLength - 1 Then
                                            Dim b(1) As Byte
                                            frE.Seek(streamPosition, System.IO.SeekOrigin.Begin)
                                            b(0) = CType(frE.ReadByte, Byte)
                                            b(1) = CType(frE.ReadByte, Byte)
                                            ContainerNR = BitConverter.ToInt16(b, 0)
                                            b = Nothing
                                        End If


                                    End If
                                    Dim ZT As ExtData
                                    ZT.LayerNR = LayerNR
                                    ZT.Rounded = Rounded
                                    ' A nonzero glbNoCorners forces square corners on every log
                                    ' field, whatever FELDE specifies.
                                    If glbNoCorners <> 0 Then
                                        ZT.Rounded = 0
                                    End If
                                    ZT.Effect = Effect

                                    ZT.statusGr = statusGr
                                    ZT.statusPV = statusPV
                                    ZT.statusOffset = statusOffset
                                    ZT.statusBitanzahl = statusBitanzahl
                                    ZT.Bildoffsetverwenden = Bildoffsetverwenden
                                    ZT.BildOffset_GR = BildOffset_GR
                                    ZT.BildOffset_PV = BildOffset_PV
                                    ZT.BildOffset_Array = BildOffset_Array
                                    ZT.ContainerNR = ContainerNR


                                    ctl = FeldDateiZuordnen(plbs, Feldtabellen, ZT, True)

                                    If Not frLB Is Nothing Then frLB.Close()
                                    ' The field type picks the builder. Type 1 is matched as a
                                    ' literal and builds a switch. A type not listed leaves
                                    ' pb.Felder(idx) as Nothing, so code that reads the fields
                                    ' must allow for gaps.
                                    Select Case CInt(ctl.Feldtyp)
                                        Case FeldTypen.ASCIIZeichenkette
                                            pb.Felder(idx) = ASCIIZeichenketteHinzufügen(ctl, True)
                                        Case FeldTypen.Dezimal
                                            pb.Felder(idx) = DezimalfeldHinzufügen(ctl, True)
                                        Case FeldTypen.Meldetext
                                            pb.Felder(idx) = MeldetextHinzufügen(ctl, True)
                                        Case FeldTypen.Proformat
                                            pb.Felder(idx) = ProFormatHinzufügen(ctl)
                                        Case 1
                                            pb.Felder(idx) = SchalterHinzufügen(ctl, True)
                                        Case FeldTypen.Zeit
                                            pb.Felder(idx) = ZeitHinzufügen(ctl, True)
                                        Case FeldTypen.Datum
                                            pb.Felder(idx) = DatumHinzufügen(ctl, False)
                                        Case FeldTypen.ProtokollBlock
                                            pb.Felder(idx) = ProtokollBlockHinzuFügen(ctl, False)
                                    End Select

                                Next
                                If connected Then
                                    frE.Close()
                                    frE = Nothing
                                End If
                                ' Before the new page is stored, the old page's field references
                                ' are cleared one by one and the page itself is released.
                                If Not Protokollierung.Bilder(FeldCounter) Is Nothing Then
                                    If Not Protokollierung.Bilder(FeldCounter).Felder Is Nothing Then
                                        Dim j As Integer
                                        For j = 0 To Protokollierung.Bilder(FeldCounter).Felder.Length - 1
                                            Protokollierung.Bilder(FeldCounter).Felder(j) = Nothing
                                        Next
                                    End If
                                    Protokollierung.Bilder(FeldCounter) = Nothing
                                End If


                                Protokollierung.Bilder(FeldCounter) = pb
                                ' The refresh flag comes from the page's bit in Protok5(3), read
                                ' before the loop.
                                Protokollierung.Bilder(FeldCounter).Aktualisieren = IsBit16(xBitzeile, CType(FeldCounter, Byte))

                            Catch ex As Exception
                                If Not frE Is Nothing Then frE.Close()
                            End Try

                        Else
                            ' Clearing the page's bit in every activity mask marks it as inactive
                            ' in the project data when its FELDB file is missing.
                            ClearBit16(Projekt.Protok5(0), CType(FeldCounter, Byte))
                            ClearBit16(Projekt.Protok5(1), CType(FeldCounter, Byte))
                            ClearBit16(Projekt.Protok5(2), CType(FeldCounter, Byte))
                            ClearBit16(Projekt.Protok5(4), CType(FeldCounter, Byte))
                            ClearBit16(Projekt.Protok5(6), CType(FeldCounter, Byte))
                        End If
                    End If
                Next


            End If
        Catch ex As Exception
            ' Any error outside the per-page handler switches logging off entirely by setting
            ' Proto to 0.
            Projekt.Proto = 0
            Dim tmpKlasse As New CFehlerVariablen
            'Error-Handling
            CFehlerBehandlung.FehlerBehandeln(ex, "frmRuntime_Load, Initialisierung Protokollierung", tmpKlasse, False, False)
        Finally
            If Not frLB Is Nothing Then frLB.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Builds a CProFormat from the field number, the trimmed field name and the trimmed call text.
    ''' Unlike ChartHinzufügen, it does not add the control to the form.
    ''' </summary>
    Public Function ProFormatHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control
        Dim ctlFE As New CProFormat
        ctlFE.Feldnummer = ctl.FeldNum
        ctlFE.Feldname = ctl.FeldNam.Trim
        ctlFE.Zeichenkette = ctl.Aufruf.Trim
        Return ctlFE
    End Function
    ''' <summary>
    ''' Empties the container list and resets the running number, so the next container added gets
    ''' lfdContainerNR 0. The function returns Nothing.
    ''' </summary>
    Public Function ContainerListeClear() As Object
        If Not Me.Container_Collection Is Nothing Then
            If Me.Container_Collection.Count > 0 Then
                Me.Container_Collection.Clear()
            End If
        End If
        Me.Container_NR = 0

    End Function
    ''' <summary>
    ''' Appends one container entry and requires Container_Collection to exist. The container number
    ''' is made from two bytes: Winkel 3 and EinFeld 1 give 3 + 1 * 256 = 259. The info text id is
    ''' built the same way from TextPara(5) and TextPara(4), so 2 and 10 give 522.
    ''' </summary>
    Public Function ContainerHinzufügen(ByVal ctl As [Global].CControl) As Object
        Dim newEntry As struct_ContainerListe_Entry
        newEntry = New struct_ContainerListe_Entry
        newEntry.FeldNummer = ctl.FeldNum
        newEntry.FeldName = ctl.FeldNam.Trim
        newEntry.Transparent = ctl.Nachkomma
        newEntry.Passwort = ctl.Passwort
        newEntry.ContainerNummer = ctl.Winkel + ctl.EinFeld * 256
        ' Entries are numbered 0, 1, 2 and so on in the order they are added. Container_InfoText
        ' looks them up by this number.
        newEntry.lfdContainerNR = Me.Container_NR
        Me.Container_NR += 1
        newEntry.Infotext = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        Me.Container_Collection.Add(newEntry)
    End Function
    ''' <summary>
    ''' Searches the list in order for the entry with the given running number. With info texts on,
    ''' it returns the trimmed text in the current language; AktuelleSprache is zero-based and
    ''' GetInfotext receives it plus 1. Otherwise it returns the field name, and "" when no entry
    ''' matches.
    ''' </summary>
    Public Function Container_InfoText(ByVal NR As Integer) As String
        Dim RC As String = ""
        If Not Me.Container_Collection Is Nothing Then
            If Me.Container_Collection.Count > 0 Then
                Dim i As Int32
                Dim Entry As struct_ContainerListe_Entry
                For i = 0 To Me.Container_Collection.Count - 1
                    Entry = New struct_ContainerListe_Entry
                    Entry = CType(Me.Container_Collection(i), struct_ContainerListe_Entry)
                    If Entry.lfdContainerNR = NR Then
                        If Projekt.InfoTexte = 1 Then
                            RC = GetInfotext(Entry.Infotext, Projekt.AktuelleSprache + 1).Trim
                        Else
                            RC = Entry.FeldName
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        Return RC
    End Function
    ''' <summary>
    ''' Builds a CChart from a parsed field record and adds it to the form, unless it is a log
    ''' field, in which case the caller keeps the returned control.
    ''' </summary>
    Public Function ChartHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Windows.Forms.Control
        Dim ctlFE As New CChart
        Dim c As Integer
        Dim Pvadresse As PVADR
        ctlFE.LayerNR = ctl.LayerNR
        ctlFE.Effects = ctl.Effect
        ctlFE.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)  '0x40 = Transparent, 0x20 = Grid
        ' Bit 0x40 of TextPara(0) makes the chart transparent and bit 0x20 turns on the grid. So
        ' TextPara(0) = &H60 sets both.
        ctlFE.Transparent = CBool(ctl.TextPara(0) And &H40)
        ctlFE.Grid = CBool(ctl.TextPara(0) And &H20)

        ctlFE.Feldnummer = ctl.FeldNum
        ctlFE.Feldname = ctl.FeldNam.Trim
        ctlFE.Location = New Point(ctl.Position1, ctl.Position2)
        ctlFE.Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
        ctlFE.Passwort = ctl.Passwort
        ctlFE.Einheit = ctl.Aufruf.TrimEnd()
        ctlFE.CHART_TYP = ctl.FüNull
        ctlFE.Winkel = ctl.Winkel
        ctlFE.DatenTypAnzeige = ctl.Offset
        ctlFE.Legende = ctl.EinFeld
        ctlFE.Effects = ctl.Effect
        ' A single transparent chart sets the form-wide hasTransparentControls. This method never
        ' resets it.
        If ctlFE.Transparent Then hasTransparentControls = True
        Pvadresse = New PVADR()
        Pvadresse.GR = ctl.Adresse1
        Pvadresse.PV = ctl.Adresse2
        Pvadresse.Offset = ctl.Adresse3
        Pvadresse.BitAnzahl = ctl.Adresse4
        ' The array index comes from the FELDE image offset value, so charts on log pages use the
        ' same array item as their record.
        Pvadresse.ArrayIndex = ctl.BildOffset_Array
        ctlFE.PVADResse = Pvadresse

        For c = 0 To 15
            Dim dummer As Integer
            dummer = ctl.Farbwahl(c)
            ' Each of the 16 Farbwahl entries is split into red, green and blue by the Red, Green
            ' and Blue helpers. The resulting color has full alpha.
            ctlFE.Farben(c) = System.Drawing.Color.FromArgb(Red(dummer), Green(dummer), Blue(dummer))
        Next
        'Textausrichtungen
        'Textausgabe entlang der X-Achse(ctl.TextPara3)(.Para3),  Bit.4 = Links , Bit.5 = Mitte,
        'Bit.6 = Rechts, Bit.2 für Obere Zeile, Bit.1 für Untere Zeile.
        'Fontname zuweisen.....
        ctlFE.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        ctlFE.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        ctlFE.Textparameter(0) = ctl.TextPara(0)
        ctlFE.Textparameter(1) = ctl.TextPara(1)
        ctlFE.Textparameter(2) = ctl.TextPara(2)

        ctlFE.Darstellung_3D = Not (ctl.D3Darst = 0)
        ' The scale factor is parsed from the formula text. A factor of 0, which includes empty
        ' text parsed to 0, is replaced by 1.
        ctlFE.Faktor = CType(ConvertString2Double(ctl.Formel.Trim()), Decimal)

        If ctlFE.Faktor = 0 Then ctlFE.Faktor = 1 'Sicherheitsnetz.....zum entwickeln
        ctlFE.Offset = ctl.Offset
        ctlFE.Rounded = ctl.Rounded

        ctlFE.ArrayItem = ctl.BildOffset_Array

        ' Aktualisieren runs only after every property above is set, so the first update sees the
        ' final configuration.
        ctlFE.Aktualisieren()

        ' The background is only pre-painted for square charts on an active layer while the
        ' pre-draw flag is set.
        If VorzeichnenFlag And IsInLayer(ctl.LayerNR) And ctlFE.Rounded = 0 Then
            'Wird beim Neuzeichnen aktualisiert.
            ctlFE.PaintParent(m_Hintergrundbild)
        End If
        If Not Protokollfeld Then
            Me.Controls.Add(ctlFE)
        End If
        Return ctlFE
    End Function

End Class
