' Keeps a runtime screen form in step with its process values and handles several of its user
' actions. Aktualisieren is the periodic pass: it refreshes every child control's status, enabled
' state, layer visibility and blinking, then handles label-field status changes, clears start
' bits, raises queued clicks and redraws layers when needed. ChangePicture swaps the background
' image. OnTabVisible and OnAuswahllisteMouseDown move the current input field and repaint the old
' and new frames. OnBenutzerClick runs the login, system-administration and password-change
' dialogs, and OnMeldestatistik starts the external mstat.exe program.
Imports System.IO
Imports System.Threading
Imports Schnittstellen

Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in phases: a per-control loop that updates status and collects work, then label
    ''' fields, start-bit reset, click events and layer refresh. Each phase adds 1000 to iStatusNr,
    ''' so the number in an error message shows where it failed. Per control it is -2 after a clean
    ''' control, so a fault in the label phase reports 998 and one in the click phase 2998. If the
    ''' last control failed, its field number stays and the phase numbers build on it instead.
    ''' </summary>
    Public Sub Aktualisieren()
        ' When m_Aktualisieren is off, the whole pass is skipped, including the reentrancy guard
        ' below.
        If Not m_Aktualisieren Then
            Exit Sub
        End If
        ' Static locals are kept per form instance, so a call that arrives while this form's pass
        ' is still running returns at once. The Finally at the end always clears it, including
        ' after the early Exit Sub on BeendenFlag.
        Static laufen As Boolean
        If laufen Then
            Exit Sub
        End If
        laufen = True

        Dim iStatusNr As Integer = -1

        ' Holds the last logged error text across calls, so an identical message from consecutive
        ' passes is logged only once.
        Static Letzterfehler As String = ""
        Try
            Dim bLeafActivated, bEnableChanged As Boolean
            Dim uStatus As FieldStatus

            Dim Statusrücksetzliste As List(Of PVADR)
            Dim Clickliste As List(Of CSteuerelement)
            Dim bBlinken As Boolean = False

            ' Masking the Long difference to 32 bits gives the elapsed milliseconds even after
            ' TickCount wraps to negative. With m_iTicks = 2147483500 and TickCount = -2147483396,
            ' the difference is -4294966896, and the mask gives 400, so no blink yet. From 500 ms
            ' on, bBlinken is true and the reference time is reset, so blinking fields toggle at
            ' most once per 500 ms.
            bBlinken = (((CLng(System.Environment.TickCount) - CLng(m_iTicks)) And &HFFFFFFFFL) >= 500)
            If bBlinken Then
                m_iTicks = System.Environment.TickCount
            End If

            ' Leaving here still runs the Finally, so the guard flag is cleared.
            If BeendenFlag Then
                Exit Sub
            End If

            ' The parent form's pass runs only when the wall-clock second differs from the one
            ' last seen, which is at most once per second. The first call only records the second.
            If m_bBildImBild And m_ParentForm IsNot Nothing Then
                Static iLetzteSek As Integer = -1
                If iLetzteSek = -1 Then iLetzteSek = Date.Now.Second
                If iLetzteSek <> Date.Now.Second Then
                    iLetzteSek = Date.Now.Second
                    m_ParentForm.Aktualisieren()
                End If
            End If

            ' BinAmAktualisieren stays true until the end of the pass, after ResumeLayout.
            BinAmAktualisieren = True
            Me.SuspendLayout()
            ' Status addresses and clickable controls are collected during the loop and handled
            ' only after it. This way bits are cleared and click handlers run once every control
            ' has been refreshed.
            Statusrücksetzliste = New List(Of PVADR)
            Clickliste = New List(Of CSteuerelement)
            For Each ctr As Control In Me.Controls
                ' Each control has its own Try, so one failing control is logged and the loop
                ' continues with the next.
                Try
                    If ctr Is Nothing Then
                    ElseIf TypeOf ctr Is CSteuerelement Then
                        Dim cS As CSteuerelement = CType(ctr, CSteuerelement)
                        ' Records the field being processed, so an error message names it.
                        iStatusNr = cS.Feldnummer

                        ' A snapshot taken before UpdateStatus. A change in Inactive or
                        ' DisabledAndInactive, or an invalid value, marks the control for a
                        ' repaint further down.
                        uStatus = cS.Status
                        cS.UpdateStatus()

                        If uStatus.Inactive <> cS.Status.Inactive OrElse uStatus.DisabledAndInactive <> cS.Status.DisabledAndInactive _
                                OrElse cS.ValueIsInvalid Then

                            bLeafActivated = True
                        Else
                            bLeafActivated = False
                        End If

                        ' Enabled is assigned only when it differs from the status.
                        If cS.Status.Disabled OrElse cS.Status.DisabledAndInactive Then
                            If ctr.Enabled Then ctr.Enabled = False
                        Else
                            If Not ctr.Enabled Then ctr.Enabled = True
                        End If

                        ' The status address of an activated field is queued so that bit 1 of its
                        ' status word can be cleared after the loop.
                        If cS.Status.Activate Then
                            Statusrücksetzliste.Add(cS.StatusAdresse)
                        End If
                        cS = Nothing
                    End If
                    Dim bDarfAngezeigtwerden As Boolean = True
                    ' The layer filter applies only when the project's layer control word is 16
                    ' bits wide. Otherwise every control passes this test.
                    If Projekt.LayerSteuerwort.BitAnzahl = 16 Then

                        ' The layer word is turned into hexadecimal text and read back as a Long
                        ' before bits are tested.
                        Dim iLayerWert As Long = CLng("&H" & Hex(LayerSteuerwortWert))

                        If TypeOf ctr Is CSteuerelement Then
                            Dim ce As CSteuerelement = CType(ctr, CSteuerelement)

                            Dim iLayer As Integer = ce.LayerNR
                            ' Layer numbers of 0 or less are never filtered. For layer 3 the mask
                            ' is 8: a word of 10 (binary 1010) contains it and the control stays
                            ' shown, while a word of 4 hides it.
                            If iLayer > 0 Then
                                If (iLayerWert And 2 ^ (iLayer)) Then
                                    'sichtbar
                                Else
                                    'unsichtbar
                                    bDarfAngezeigtwerden = False
                                End If
                            End If
                        End If


                    End If

                    ' Controls that pass the layer test are refreshed unless their status is
                    ' Invisible. A layer-hidden control keeps its Visible state here, and only a
                    ' CLinienDiagramm is still updated.
                    If bDarfAngezeigtwerden Then

                        If TypeOf ctr Is CSteuerelement AndAlso Not CType(ctr, CSteuerelement).Status.Invisible Then
                            ' When scripts have changed field texts, every shown field is
                            ' repainted. The flag is cleared at the end of the pass.
                            If glb_FeldTextÄnderung_durchScripte Then
                                ctr.Invalidate()
                            End If

                            Dim ctrs As CSteuerelement = CType(ctr, CSteuerelement)
                            ' Only active fields that are neither disabled nor
                            ' disabled-and-inactive get their OnClick raised after the loop.
                            If ctrs.Status.Activate AndAlso Not ctrs.Status.Disabled AndAlso Not ctrs.Status.DisabledAndInactive Then
                                Clickliste.Add(ctr)
                            End If
                            ctrs = Nothing

                            ' Select Case True takes the first matching case. A CBildFormat is
                            ' always hidden here. A CTabelle is shown once initialised unless it
                            ' is in Bedienen mode. Any other field is made visible only if its
                            ' status address is 16 bits wide.
                            Select Case True


                                Case TypeOf ctr Is CBildFormat
                                    Dim blF As CBildFormat = CType(ctr, CBildFormat)
                                    If blF.Visible Then
                                        blF.Visible = False
                                    End If
                                    blF = Nothing

                                Case TypeOf ctr Is CTabelle
                                    Dim tabX = CType(ctr, CTabelle)
                                    If tabX.isInited Then
                                        If Not tabX.Visible Then
                                            If tabX.Modus <> CTabelle.Modes.Bedienen Then
                                                tabX.Visible = True
                                            End If
                                        End If
                                    End If
                                    tabX = Nothing

                                Case Else
                                    If CType(ctr, CSteuerelement).StatusAdresse.BitAnzahl = 16 Then
                                        If Not ctr.Visible Then
                                            ctr.Visible = True
                                        End If
                                    End If

                            End Select
                            If bLeafActivated Then ctr.Invalidate()


                            ' These type checks are independent If blocks, not a chain. A control
                            ' that matches several of the types gets each matching update, in the
                            ' order written.
                            If TypeOf ctr Is CSymbolAnimation Then
                                Dim bl = CType(ctr, CSymbolAnimation)
                                bl.Aktualisieren()
                            End If


                            ' The CAnalogbalken test is reached only for controls that are also
                            ' CSchalter. Both branches toggle blinking only on a blink tick and
                            ' then update.
                            If TypeOf ctr Is CSchalter Then
                                If TypeOf ctr Is CAnalogbalken Then
                                    Dim cc As CAnalogbalken = CType(ctr, CAnalogbalken)
                                    If cc.Blinken And bBlinken Then
                                        cc.BlinkzustandWechseln()
                                    End If
                                    cc.Aktualisieren()
                                Else


                                    Dim c As CSchalter = CType(ctr, CSchalter)
                                    If c.Blinken And bBlinken Then
                                        c.BlinkzustandWechseln()
                                    End If
                                    c.Aktualisieren()

                                End If
                            End If

                            If TypeOf ctr Is cBitschalter Then
                                Dim bitC = CType(ctr, cBitschalter)
                                bitC.Aktualisieren()
                            End If

                            If TypeOf ctr Is cTastenTransfer Then
                                Dim ttstC = CType(ctr, cTastenTransfer)
                                ttstC.Aktualisieren()
                            End If

                            If TypeOf ctr Is CMediaFeld Then
                                Dim cmfC = CType(ctr, CMediaFeld)
                                cmfC.Aktualisieren()
                            End If

                            If TypeOf ctr Is CKreisZeiger Then
                                Dim cd As CKreisZeiger = CType(ctr, CKreisZeiger)
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CDezimal Then
                                Dim cd As CDezimal = CType(ctr, CDezimal)
                                If cd.Blinken And bBlinken Then
                                    cd.BlinkzustandWechseln()
                                End If
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CFormFarbschalter Then
                                Dim cd As CFormFarbschalter = CType(ctr, CFormFarbschalter)
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CMeldetext Then
                                Dim cd As CMeldetext = CType(ctr, CMeldetext)
                                If cd.Blinken And bBlinken Then
                                    cd.BlinkzustandWechseln()
                                End If
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CAufruf Then
                                Dim cd As CAufruf = CType(ctr, CAufruf)
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CTaster Then
                                Dim cd As CTaster = CType(ctr, CTaster)
                                If cd.Blinken And bBlinken Then
                                    cd.BlinkzustandWechseln()
                                End If
                                cd.Aktualisieren()
                            End If
                            If TypeOf ctr Is CASCIIZeichenkette Then
                                Dim cd As CASCIIZeichenkette = CType(ctr, CASCIIZeichenkette)
                                cd.Aktualisieren()
                            End If
                            If TypeOf ctr Is CZeit Then
                                Dim cd As CZeit = CType(ctr, CZeit)
                                cd.Aktualisieren()
                            End If
                            If TypeOf ctr Is CDatum Then
                                Dim cd As CDatum = CType(ctr, CDatum)
                                cd.Aktualisieren()
                            End If

                            If TypeOf ctr Is CLinienDiagramm Then
                                Dim at As CLinienDiagramm = CType(ctr, CLinienDiagramm)
                                at.Aktualisieren()
                            End If

                            If TypeOf ctr Is CLinienAnimation Then
                                Dim crtl = CType(ctr, CLinienAnimation)
                                crtl.Aktualisieren()
                            End If

                            If TypeOf ctr Is cTastenTransfer Then
                                Dim crtl = CType(ctr, cTastenTransfer)
                                crtl.Aktualisieren()
                            End If
                            If TypeOf ctr Is Skala Then
                                Dim dd As Skala = CType(ctr, Skala)
                                dd.Aktualisieren()
                                dd = Nothing
                            End If

                            If TypeOf ctr Is DBReportPro Then
                                Dim dd = CType(ctr, DBReportPro)
                                dd.Aktualisieren()
                                dd = Nothing
                            End If

                            If TypeOf ctr Is DBDataProvider Then
                                Dim dd = CType(ctr, DBDataProvider)
                                dd.Aktualisieren()
                                dd = Nothing

                            End If

                            If TypeOf ctr Is Systemfeld Then
                                Dim dd = CType(ctr, Systemfeld)
                                dd.Aktualisieren()
                                dd = Nothing

                            End If


                            If TypeOf ctr Is LogView Then
                                Dim dd = CType(ctr, LogView)
                                dd.Aktualisieren()
                                dd = Nothing
                            End If


                            ' A table gets its data update after the visibility handling in the
                            ' Select Case above.
                            If TypeOf ctr Is CTabelle Then
                                Dim dd As CTabelle = CType(ctr, CTabelle)
                                dd.Aktualisieren()
                                dd = Nothing
                            End If

                            If TypeOf ctr Is CChart Then
                                Dim dd As CChart = CType(ctr, CChart)
                                dd.Aktualisieren()
                                dd = Nothing
                            End If


                        Else 'hide control indipendent (evtl. unbenutzt- siehe layer
                            ' This branch also sees shown controls that are not CSteuerelement.
                            ' For those the type test fails and nothing happens.
                            If TypeOf ctr Is CSteuerelement Then
                                ctr.Visible = False
                            End If
                        End If
                    Else
                        ' Layer-hidden line diagrams keep receiving updates even though they stay
                        ' out of view.
                        If TypeOf ctr Is CLinienDiagramm Then
                            Dim at As CLinienDiagramm = CType(ctr, CLinienDiagramm)
                            at.Aktualisieren()
                        End If
                    End If

                    ' Set after a control finishes without error, so a later phase error is not
                    ' blamed on this field.
                    iStatusNr = -2
                Catch exC As Exception
                    Dim tmpError As String = "ERR Aktualsieren A" & exC.ToString & " " & Me.BildIndex.ToString & "/" & iStatusNr.ToString & " " & Date.Now.Second.ToString
                    If tmpError <> Letzterfehler Then
                        Letzterfehler = tmpError
                        ' Only consecutive repeats are suppressed. The text includes the current
                        ' second, so a fault that keeps recurring is logged again each new second.
                        ' The size check runs before Enqueue, so the queue can hold
                        ' MaxDRANETRAMeldungen + 1 entries.
                        SyncLock DRANETRAMeldungen
                            If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then DRANETRAMeldungen.Dequeue()
                            DRANETRAMeldungen.Enqueue(Letzterfehler)
                        End SyncLock
                        SysLog(98, tmpError, Me.BildIndex, iStatusNr)
                    End If
                End Try
            Next
            ' The post-loop phases have their own Try. Their errors are written only to SysLog as
            ' error C, not to DRANETRAMeldungen, and the pass still reaches ResumeLayout.
            Try
                iStatusNr = iStatusNr + 1000
                Dim bLabelFeldStatusChanged As Boolean = False
                Dim bInvalidateAll As Boolean = False
            If Me.m_labelFieldsWithStatus IsNot Nothing AndAlso Me.m_labelFieldsWithStatus.Count > 0 Then
                For i As Integer = 0 To Me.m_labelFieldsWithStatus.Count - 1
                    If Me.m_labelFieldsWithStatus(i) IsNot Nothing Then
                        With Me.m_labelFieldsWithStatus(i)
                            uStatus = Me.m_labelFieldsWithStatus(i).Status
                            .UpdateStatus()

                            If uStatus.Inactive <> .Status.Inactive OrElse uStatus.DisabledAndInactive <> .Status.DisabledAndInactive Then
                                bEnableChanged = True
                            ElseIf uStatus.Invisible <> .Status.Invisible Then
                                bEnableChanged = True
                            End If

                            If uStatus.Invisible <> Me.m_labelFieldsWithStatus(i).Status.Invisible Then
                                If Me.m_labelFieldsWithStatus(i).Status.Invisible Then
                                    bInvalidateAll = True
                                End If
                            End If
                            If uStatus.Inactive <> Me.m_labelFieldsWithStatus(i).Status.Inactive Then
                                If Me.m_labelFieldsWithStatus(i).Status.Inactive Then
                                    bInvalidateAll = True
                                    bLabelFeldStatusChanged = True
                                End If
                            End If
                            If uStatus.DisabledAndInactive <> Me.m_labelFieldsWithStatus(i).Status.DisabledAndInactive Then

                                If Me.m_labelFieldsWithStatus(i).Status.DisabledAndInactive Then
                                    bInvalidateAll = True
                                    bLabelFeldStatusChanged = True
                                End If
                            End If

                            If uStatus.Invisible <> Me.m_labelFieldsWithStatus(i).Status.Invisible Then
                                If Not Me.m_labelFieldsWithStatus(i).Status.Invisible Then
                                    bLabelFeldStatusChanged = True
                                End If
                            End If
                            If uStatus.Inactive <> Me.m_labelFieldsWithStatus(i).Status.Inactive Then
                                If Me.m_labelFieldsWithStatus(i).Status.Inactive Then
                                Else
                                    bLabelFeldStatusChanged = True
                                End If
                            End If
                            If uStatus.DisabledAndInactive <> Me.m_labelFieldsWithStatus(i).Status.DisabledAndInactive Then
                                If Me.m_labelFieldsWithStatus(i).Status.DisabledAndInactive Then
                                Else
                                    bLabelFeldStatusChanged = True
                                End If
                            End If

                        End With
                    End If
                Next
            End If
            ' Both calls after Then belong to the single-line If, so they run only when a full
            ' redraw was requested.
            If bInvalidateAll Then SetzeHintergrundbild(False) : AdjustTransparentBackgroundControls(-1)
            iStatusNr = iStatusNr + 1000
            'Felder für Startstatus rücksetzen
            If Statusrücksetzliste IsNot Nothing Then
                If Statusrücksetzliste.Count > 0 Then
                    For i As Integer = 0 To Statusrücksetzliste.Count - 1
                        ' Reads each queued field's status word and clears bit 1 only when it is
                        ' set. A value that Convert.ToInt16 cannot convert throws into error C,
                        ' and the later phases are skipped for this pass.
                        Dim iTempStat As Int16 = Convert.ToInt16(LesePVA(Statusrücksetzliste(i)))
                        If IsBit16(iTempStat, 1) Then
                            SchreibePVA(Statusrücksetzliste(i), ClearBit16(iTempStat, 1))
                        End If
                    Next i
                    Statusrücksetzliste.Clear()
                End If
                Statusrücksetzliste = Nothing
            End If
            iStatusNr = iStatusNr + 1000
            'onClick-Event auslösen
            If Clickliste IsNot Nothing Then
                If Clickliste.Count > 0 Then
                    For i As Integer = 0 To Clickliste.Count - 1
                        If Clickliste(i) IsNot Nothing Then
                            Clickliste(i).RaiseOnClick()
                        End If
                    Next i
                    Clickliste.Clear()
                End If
                Clickliste = Nothing
            End If

            iStatusNr = iStatusNr + 1000
            If glb_FeldTextÄnderung_durchScripte Then
                bEnableChanged = True
            End If
            If bEnableChanged Then bLabelFeldStatusChanged = True

            ' A change from form colour switches, label enable state or script text rereads the
            ' layer word, or uses -1 when the layer word is not 16 bits wide. It then reapplies
            ' the layers, repaints the form and every field, and always triggers the label layer
            ' refresh below.
            If GlbFormFarbschalterGeändert OrElse bEnableChanged Then
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    LayerSteuerwortWert = VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert
                Else
                    LayerSteuerwortWert = -1
                End If

                AjustLayer(LayerSteuerwortWert, False)
                bLabelFeldStatusChanged = True
                Me.Invalidate()
                AdjustTransparentBackgroundControls(-1)
                For Each ctr As Control In Me.Controls
                    If ctr IsNot Nothing AndAlso TypeOf ctr Is CSteuerelement Then
                        ctr.Invalidate()
                    End If
                Next
            End If
            ' The layer word is read again here because this step can run without the block above.
            If bLabelFeldStatusChanged Then
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    LayerSteuerwortWert = VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert
                Else
                    LayerSteuerwortWert = -1
                End If
                AdjustLabelLayerRefresh(LayerSteuerwortWert)
            End If

            iStatusNr = iStatusNr + 1000
            Catch ex2 As Exception
                Dim tmpError2 As String = "ERR Aktualsieren C " & ex2.ToString & " " & Me.BildIndex.ToString & "/" & iStatusNr.ToString & " " & Date.Now.Second.ToString
                If tmpError2 <> Letzterfehler Then
                    Letzterfehler = tmpError2
                    SysLog(98, tmpError2, Me.BildIndex, iStatusNr)
                End If
            End Try
            ' Pairs with SuspendLayout at the start of the loop.
            Me.ResumeLayout()
            BinAmAktualisieren = False
            If glb_FeldTextÄnderung_durchScripte Then glb_FeldTextÄnderung_durchScripte = False
        Catch ex As Exception
            Dim tmpError As String = "ERR Aktualsieren B " & ex.ToString & " " & Me.BildIndex.ToString & "/" & iStatusNr.ToString & " " & Date.Now.Second.ToString
            If tmpError <> Letzterfehler Then
                Letzterfehler = tmpError
                SyncLock DRANETRAMeldungen
                    If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then DRANETRAMeldungen.Dequeue()
                    DRANETRAMeldungen.Enqueue(Letzterfehler)
                End SyncLock
                SysLog(98, tmpError, Me.BildIndex, iStatusNr)
            End If
        Finally
            laufen = False
        End Try
    End Sub


    ''' <summary>
    ''' Looks up the file as given, then under m_ProjectFolder, then under m_appPath. Results in
    ''' VStatus: -2 when it is not found, -1 for an extension other than png, jpg, gif or bmp, and 2
    ''' on an exception. On success VStatus is left as the caller passed it. The extension is
    ''' compared in lower case, so "bild.PNG" is accepted.
    ''' </summary>
    Public Sub ChangePicture(ByVal Filename As String, ByRef VStatus As Integer)
        Dim VorigerName As String
        Dim PicExt As String
        Dim Extensionslist() As String
        Try
            VorigerName = Filename
            If File.Exists(Filename) = False Then Filename = m_ProjectFolder & VorigerName
            If File.Exists(Filename) = False Then Filename = m_appPath & VorigerName
            If File.Exists(Filename) = False Then VStatus = -2 : Filename = VorigerName : Exit Sub
            PicExt = Path.GetExtension(Filename).ToLower

            Extensionslist = New String() {".png", ".jpg", ".gif", ".bmp"}

            If Array.IndexOf(Extensionslist, PicExt, 0, Extensionslist.Length) = -1 Then
                VStatus = -1
                Exit Sub
            End If
            SetzeHintergrundbild(Filename)
            ' Keeps the resolved full path, not the name the caller passed.
            m_strLetzterHGBildPfad = Filename
            Me.Invalidate()
            ' Update and Refresh force the new background to paint at once instead of waiting for
            ' the next paint message.
            Me.Update()
            Me.Refresh()

        Catch ex As Exception
            VStatus = 2
            Me.Invalidate()
            Me.Update()
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Searches the input-field list for the field with number FeldNr and makes it current. The
    ''' frames of the old and new fields are repainted, enlarged by 3 pixels on each side. A field
    ''' at X=10, Y=20, W=100, H=30 invalidates (7, 17, 106, 36). m_FeldEingabe is left at the last
    ''' entry examined, even when no field matches.
    ''' </summary>
    Private Sub OnTabVisible(ByVal FeldNr As Integer)
        For i As Integer = 0 To Eingabefeldliste.Count - 1
            m_FeldEingabe = CType(Eingabefeldliste.Item(i), EingabeFeldType)
            If m_FeldEingabe.NR = FeldNr Then
                Me.m_FeldAlt = CType(Eingabefeldliste.GetByIndex(Me.AktuellesEingabeFeld), EingabeFeldType)
                m_iAktuellesFeld = i
                Me.Invalidate(New Rectangle(m_FeldAlt.X - 3, m_FeldAlt.Y - 3, m_FeldAlt.W + 6, m_FeldAlt.H + 6))
                Me.Invalidate(New Rectangle(m_FeldEingabe.X - 3, m_FeldEingabe.Y - 3, m_FeldEingabe.W + 6, m_FeldEingabe.H + 6))
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Does the same field switch as OnTabVisible, then repaints at once with Update.
    ''' </summary>
    Private Sub OnAuswahllisteMouseDown(ByVal FeldNr As Integer)
        For i As Integer = 0 To Eingabefeldliste.Count - 1
            m_FeldEingabe = CType(Eingabefeldliste.Item(i), EingabeFeldType)
            If m_FeldEingabe.NR = FeldNr Then
                'neues Eingabefeld
                Me.m_FeldAlt = CType(Eingabefeldliste.GetByIndex(Me.AktuellesEingabeFeld), EingabeFeldType)
                m_iAktuellesFeld = i
                Me.Invalidate(New Rectangle(m_FeldAlt.X - 3, m_FeldAlt.Y - 3, m_FeldAlt.W + 6, m_FeldAlt.H + 6))
                Me.Invalidate(New Rectangle(m_FeldEingabe.X - 3, m_FeldEingabe.Y - 3, m_FeldEingabe.W + 6, m_FeldEingabe.H + 6))
                Exit For
            End If
        Next i
        Me.Update() 'refresh=> a bissl langsamer (flackern der felder)...
    End Sub

    ''' <summary>
    ''' The dialog is prefilled with the current user, or with entry 0 when no one is logged in. A
    ''' cancelled dialog or an empty name ends here. A name equal to entry 0 must pass the system
    ''' password check, or both codes must be empty. It then opens the user administration and
    ''' continues into the login logic below; a wrong code shows hint mode 1 and returns.
    ''' </summary>
    Public Sub OnBenutzerClick()
        If BenutzerVerwaltung IsNot Nothing Then BenutzerVerwaltung.CheckforUpdate(False)
        Dim Abfrage As frmAlphaCode
        Dim Code As String = ""
        Dim Nutzername As String
        lastActivity = Date.Now

        If BenutzerVerwaltung.Akt_Benutzer.Benutzername.Trim <> "" Then
            Nutzername = BenutzerVerwaltung.Akt_Benutzer.Benutzername
        Else
            Nutzername = BenutzerVerwaltung(0).Benutzername
        End If

        If Nutzername.Length < 1 Then
            Nutzername = BenutzerVerwaltung(0).Benutzername
        End If


        Abfrage = New frmAlphaCode(Nutzername, Code)
        If Abfrage.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Nutzername = Abfrage.Username
            Code = Abfrage.Passwort
        Else
            Abfrage.Dispose()
            Exit Sub
        End If
        Nutzername = Abfrage.Username
        Code = Abfrage.Passwort


        If Nutzername.Trim = "" Then
            Abfrage.Dispose()
            Abfrage = Nothing
            Exit Sub
        End If

        'Systempasswortesystemverwaltung
        If Nutzername = BenutzerVerwaltung(0).Benutzername Then
            If BenutzerVerwaltung.SystemPasswortPrüfen(Code) Or _
              ((Code.Trim.Length = 0) And (BenutzerVerwaltung(0).Passwort.Trim.Length = 0)) Then
                SysLog(21, " ") 'systempasswort erkannt (login)
                Dim SysVerwaltung As New frmBenutzerverwaltung
                SysVerwaltung.ShowDialog()

                SysVerwaltung.Dispose()
                SysVerwaltung = Nothing
                SysLog(1, "", m_iBildIndex, 0, "", "", "", Nutzername)
            Else
                SysLog(20, " ", 0, 0, "", "", "", Nutzername) 'systempasswort erkannt falsch registrieren
                Dim SysVerwaltung As New frmBenutzerverwaltungHinWeis
                SysVerwaltung.SetModus(1)
                SysVerwaltung.ShowDialog()
                SysVerwaltung.Dispose()
                SysVerwaltung = Nothing
                Abfrage.Dispose()
                Abfrage = Nothing
                Exit Sub
            End If
        End If

        'login?
        If BenutzerVerwaltung.Akt_Benutzer.Benutzername = "" Then 'login (ansonsten code ändern ?)
            If BenutzerVerwaltung.Login(Nutzername, Code) Then
                SysLog(21, " ", 0, 0, "", "", "", Nutzername)
            Else
                SysLog(20, " ", 0, 0, "", "", "", Nutzername)
            End If
        ElseIf Nutzername = BenutzerVerwaltung.Akt_Benutzer.Benutzername Then
            'passwort ändern (selber nutzer), nur mit dem bisherigen Passwort
            If Nutzername <> BenutzerVerwaltung(0).Benutzername AndAlso BenutzerVerwaltung.Login(Nutzername, Code) Then
                For i As Integer = 1 To 32
                    If BenutzerVerwaltung(i).Benutzername.ToUpper = Nutzername.ToUpper Then
                        If BenutzerVerwaltung(i).BenutzerDarfCodeÄndern Then
                            'gültiger Nutzername + passwortänderung erlaubt
                            Abfrage.Username = "New Password"
                            If Abfrage.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                Code = Abfrage.Passwort
                                BenutzerVerwaltung.SetNewUserPasswort(Nutzername, Code)
                                BenutzerVerwaltung.SetAktUser(Nutzername)
                                SysLog(28, " ", 0, 0, "", "", "", Nutzername)

                            End If
                            Abfrage.Close()
                        Else
                            ' A user without the right to change the code gets four beeps 150 ms
                            ' apart and hint mode 3.
                            For Dc As Integer = 1 To 4
                                Beep()
                                Thread.Sleep(150)
                            Next
                            Dim SysVerwaltung As New frmBenutzerverwaltungHinWeis
                            SysVerwaltung.SetModus(3)
                            SysVerwaltung.ShowDialog()
                            SysVerwaltung.Dispose()
                            SysVerwaltung = Nothing

                        End If
                    End If
                Next
            End If
            'ansonsten: passwort ändern tur seite benutzer0 inaktiv
        Else 'anmelden
            'neue anmeldung
            If BenutzerVerwaltung.Login(Nutzername, Code) Then
                SysLog(21, " ", 0, 0, "", "", "", Nutzername)
            Else
                SysLog(20, " ", 0, 0, "", "", "", Nutzername)
            End If
        End If
        Abfrage.Dispose()
        Abfrage = Nothing
    End Sub

    Private Sub OnFüllen(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The permission check runs only when the call has a password level above 0 and password
    ''' management is active, and it returns when the right is missing. The program is looked for in
    ''' visampfad, then in m_appPath, then under visampfad again through a relative path.
    ''' EingabeErfolgt runs whether or not the file was found, but not after a denied permission or
    ''' an exception.
    ''' </summary>
    Private Sub OnMeldestatistik(auf As CAufruf)
        Try
            If auf.Passwort > 0 And Projekt.PasswortVerwaltung = enuPasswort.Aktiv Then
                If BerechtigungVorhanden(auf.Passwort) = False Then
                    Exit Sub
                End If
            End If

            AktuellesEingabeFeld = auf.Feldnummer
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                MsgBox("Meldestatistik not available!")
            Else
                Dim strPfadFkt As String = visampfad & "mstat.exe"
                If Not File.Exists(strPfadFkt) Then
                    strPfadFkt = m_appPath & "mstat.exe"
                End If
                If Not File.Exists(strPfadFkt) Then
                    strPfadFkt = visampfad & ".\.\mstat.exe"
                End If

                Dim Argument As String = ""
                ' The argument string begins with the quoted program path itself, followed by the
                ' project file and /S=1.
                Argument = """" & strPfadFkt & """" & " /DOTNET /P=" & m_ProjectFile & " /S=1"

                If File.Exists(strPfadFkt) Then
                    ModAPIWrapper.ProzessStarten(strPfadFkt, Argument)
                Else
                    MsgBox("File not found:" & vbCrLf & strPfadFkt)
                End If
            End If

            EingabeErfolgt(auf.Feldnummer)
        Catch ex As Exception
            MsgBox("Error Aufruf Meldestatsitik" & vbCrLf & ex.ToString)
        End Try
    End Sub

End Class
