' Handles clicks on bit switches and media fields of a runtime screen, and shows or hides its
' labels and controls according to a layer mask. A bit switch either flips one bit of its process
' word directly or opens a modal picker of symbols or field texts. The chosen entry is converted
' with the switch's offset and factor, written through [Global].SchreibePV16, logged, and passed
' on to the field-group lists. Layer handling reads a 16-bit layer word in which bit n enables
' layer n. AjustLayer changes label and control visibility by that mask, then calls
' AdjustLabelLayerRefresh and AdjustTransparentBackgroundControls, and stores the value it applied
' in hm. While AjustLayer runs, ModGlobal.m_Aktualisieren is switched off and
' ModGlobal.BinAmLayerAktualisieren is set; both are restored before it returns.
Imports System.Windows.Forms


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Layer value applied by the last AjustLayer call that got past its change check. It starts at
    ''' 0, so a first call with Layerwert 0 counts as unchanged and returns before invalidating.
    ''' </summary>
    Private hm As Integer

    ''' <summary>
    ''' Click handler for a cBitschalter; the sender is cast to that type. Outside group edit mode
    ''' it writes a new value and then runs EingabeErfolgt and the group updates.
    ''' </summary>
    Public Sub BitSchalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim cs As cBitschalter = CType(sender, cBitschalter)

        Dim peValueBytes() As Byte
        Dim pePVAddress As ModGlobal.PVADR
        Dim bBitNr As Byte
        '=============================== 
        MyBase.OnClick(e)

        ' Switches that are not input fields ignore the click completely, including group
        ' selection.
        If cs.Eingabefeld = False Then Exit Sub
        '------------------------------------------------------------------
        ' Wenn Gruppenmodus, dann anzeigen, dass Control ausgewählt wurde.
        '------------------------------------------------------------------
        If ModGlobal.glb_GroupEditMode Then
            ' In group edit mode a click only toggles the selection. A field marked
            ' FieldgroupableBlocked can be deselected, but a selection attempt is undone at once,
            ' so such a field never stays chosen.
            cs.GroupMode_Choosen = Not cs.GroupMode_Choosen
            If cs.GroupMode_Choosen Then
                If cs.FieldgroupableBlocked Then
                    cs.GroupMode_Choosen = False
                End If
            End If
            '------------------------------------------------------------------
            cs.Invalidate()
        Else
            '------------------------------------------------------------------

            Dim strOldValue As String = cs.PVWert.ToString

            ' Touch and mouse can both raise a click for one press. When TouchUpHandled is set,
            ' TouchClicked is marked and this click goes ahead. The next click then only clears
            ' all three flags and returns.
            If cs.TouchClicked Then
                cs.TouchClicked = False
                cs.TouchDownHandled = False
                cs.TouchUpHandled = False
                Exit Sub
            End If

            If cs.TouchUpHandled Then
                cs.TouchClicked = True
            End If

            ' AktuellesEingabeFeld is updated before the checks below, so it changes even when a
            ' later check ends the click.
            AktuellesEingabeFeld = cs.Feldnummer
            ' A switch with no address bits has nothing to write.
            If cs.PVADResse.BitAnzahl = 0 Then Exit Sub


            ' Den Passwort Level checken
            If cs.Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
                ' The password check applies only when the switch has a level above 0 and project
                ' password management is 1. Without permission the click ends here and nothing is
                ' written.
                If Not BerechtigungVorhanden(cs.Passwort) Then Exit Sub
            End If

            ' While a picker dialog is open, the form's screen position is published in
            ' glb_DesktopX/Y. The previous values are saved here and put back after either branch.
            Dim iDesktopXAlt As Integer = ModGlobal.glb_DesktopX
            Dim iDesktopYAlt As Integer = ModGlobal.glb_DesktopY
            ModGlobal.glb_DesktopX = Me.Left
            ModGlobal.glb_DesktopY = Me.Top

            If cs.PVADResse.BitAnzahl = 1 Then
                ' Single-bit switch: the current word is XORed with a mask of bit Offset. For
                ' example, Wert 5 (binary 0101) with Offset 1 gives 5 Xor 2 = 7, so bit 1 flips
                ' and all other bits keep their state.
                Dim iValue As Integer = VDF(cs.PVADResse.GR, cs.PVADResse.PV).Wert Xor (1 << cs.PVADResse.Offset)

                ' The Integer is split into bytes, and the first two are read back as a Short for
                ' the 16-bit write.
                peValueBytes = BitConverter.GetBytes(iValue)

                Dim nValue As Short = BitConverter.ToInt16(peValueBytes, 0)
                pePVAddress = cs.PVADResse
                ' BitAnzahl is set to 16 on the local copy so the whole word is written. The
                ' toggled word already carries the unchanged bits.
                pePVAddress.BitAnzahl = 16
                [Global].SchreibePV16(nValue, pePVAddress, -1)

                Dim c As CSteuerelement = CType(cs, CSteuerelement)
                ' The log records the word before and after the toggle, not only the bit.
                ModLOGGING.SysLog(LogType.SwitchClick, "BITSWITCH CLICK", Me.m_iBildIndex, c.Feldnummer, c.Feldname, strOldValue, nValue.ToString, "")

                ' For single-bit switches the group updates run here, and the same calls run again
                ' after the branches end.
                If ModGlobal.glb_GroupActiveMode Then
                    If cs.FieldgroupableBlocked Then
                    Else
                        SetGroupListValues(cs, strOldValue)
                    End If
                End If

                If ModGlobal.GLB_GroupFieldsSimple Then
                    If cs.FieldgroupableBlocked Then
                    Else
                        SetGroupRectList(cs)
                    End If
                End If
            Else
                ' Multi-bit switch: the number of options is 2^BitAnzahl, e.g. 2 bits give 4. A
                ' MaxAdresse with bits overrides this with its current value + 1, e.g. 5 gives 6.
                Dim iMaxBits As Integer = CType(2 ^ cs.PVADResse.BitAnzahl, Integer)
                If cs.MaxAdresse.BitAnzahl > 0 Then
                    iMaxBits = ModGlobal.VDF(cs.MaxAdresse.GR, cs.MaxAdresse.PV).Wert + 1
                End If

                ' The pickers have room for at most 8 options, so larger counts are cut to 8.
                If iMaxBits > 8 Then iMaxBits = 8

                ' iAbstand keeps the symbol popup at least 40 pixels above the form's bottom edge.
                ' iScreenWidth is the popup width assumed in the right-edge check.
                Dim iAbstand As Integer = 40
                Dim iScreenWidth As Integer = 110
                If cs.AlsSymbol Then
                    Dim iTop As Integer = Top + cs.Top
                    Dim b As Integer = iMaxBits
                    ' The height check assumes at most 5 rows of symbols; more than 5 options
                    ' widen the assumed popup to 130.
                    If b > 5 Then
                        b = 5
                        iScreenWidth = 130
                    End If
                    ' Example: form Top 0, Height 600, b 4 gives a popup height of 4*32+8 = 136.
                    ' With iTop 500, 636 >= 560, so iTop becomes 600-136-40 = 424.
                    If iTop + (b * 32 + 8) >= Me.Top + Height - iAbstand Then ' Grafik ist 32*32, Umrandung 5, Offset 3
                        iTop = Top + Height - (b * 32 + 8) - iAbstand
                    End If

                    Dim iLeft As Integer = Left + cs.Left
                    ' A popup that would cross the form's right edge is moved so that it ends at
                    ' that edge.
                    If iLeft + iScreenWidth >= Me.Left + Width Then
                        iLeft = Left + Width - iScreenWidth
                    End If
                    ' Negative coordinates are replaced by 1.
                    If iLeft < 0 Then iLeft = 1
                    If iTop < 0 Then iTop = 1


                    Dim Position As Point = New Point(iLeft, iTop)

                    ' The position goes to the constructor, but Location is set again below to
                    ' centre the dialog on the screen.
                    Dim dt As frmSchAusBild = New frmSchAusBild(Position)
                    Dim m_bPB_Auswahl As CPbAuswahl

                    ' Labels at or above iMaxBits are hidden; e.g. iMaxBits 3 leaves Label1 to
                    ' Label3 visible. iErstesBit is fixed at 0, so only the iMaxBits test decides.
                    If iMaxBits > 0 Then
                        Dim iErstesBit As Integer = 0
                        If iErstesBit > 0 Or iMaxBits < 1 Then dt.Label1.Visible = False
                        If iErstesBit > 1 Or iMaxBits < 2 Then dt.Label2.Visible = False
                        If iErstesBit > 2 Or iMaxBits < 3 Then dt.Label3.Visible = False
                        If iErstesBit > 3 Or iMaxBits < 4 Then dt.Label4.Visible = False
                        If iErstesBit > 4 Or iMaxBits < 5 Then dt.Label5.Visible = False
                        If iErstesBit > 5 Or iMaxBits < 6 Then dt.Label6.Visible = False
                        If iErstesBit > 6 Or iMaxBits < 7 Then dt.Label7.Visible = False
                        If iErstesBit > 7 Or iMaxBits < 8 Then dt.Label8.Visible = False
                    End If

                    Dim iI As Integer
                    For iI = 0 To iMaxBits - 1
                        ' One 32×32 button is created per option, with Wertigkeit set to its
                        ' index. Symbole, Vordergrundfarben and Hintergrundfarben are read by
                        ' option index, so each needs at least iMaxBits entries.
                        m_bPB_Auswahl = New CPbAuswahl


                        If Not cs.Symbole(iI) Is Nothing Then
                            m_bPB_Auswahl.Symbol = cs.Symbole(iI)
                        End If
                        m_bPB_Auswahl.AlsSymbol = cs.AlsSymbol
                        ' Options 0 to 3 form a column at x 22 and options 4 to 7 a column at x
                        ' 81, 34 pixels apart: index 5 sits at (81, 42).
                        If iI <= 3 Then
                            m_bPB_Auswahl.Location = New Point(22, 8 + iI * 34)
                        Else
                            m_bPB_Auswahl.Location = New Point(81, 8 + (iI - 4) * 34)
                        End If

                        m_bPB_Auswahl.Size = New Size(32, 32)
                        m_bPB_Auswahl.Vordergrund = cs.Vordergrundfarben(iI)
                        m_bPB_Auswahl.Hintergrundfarbe = cs.Hintergrundfarben(iI)
                        m_bPB_Auswahl.Wertigkeit = iI

                        dt.Controls.Add(m_bPB_Auswahl)
                        AddHandler m_bPB_Auswahl.Click, AddressOf dt.b_Click
                    Next

                    Dim iHeigth As Integer = m_bPB_Auswahl.Location.Y + m_bPB_Auswahl.Height + dt.Height - dt.ClientRectangle.Height
                    Dim iWidth As Integer = m_bPB_Auswahl.Location.X + m_bPB_Auswahl.Width

                    ' Size by option count. For 3 options: width 64, height (3+1.3)*32 = 137.6,
                    ' rounded to 138. From 5 options on: width 128, height 32*5.6 = 179.2, rounded
                    ' to 179.
                    If iMaxBits < 5 Then
                        iWidth = m_bPB_Auswahl.Width * 2
                        iHeigth = CType((iMaxBits + 1.3) * m_bPB_Auswahl.Height, Integer)
                    Else
                        iWidth = m_bPB_Auswahl.Width * 4
                        iHeigth = CType(m_bPB_Auswahl.Height * 5.6, Integer)
                    End If

                    dt.Height = iHeigth
                    dt.Width = iWidth

                    ' The dialog is centred on the primary screen's working area. For example, a
                    ' 1920×1040 area and a 128×179 dialog give (896, 430).
                    dt.Location = New Point(CType(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2, Integer) - CType(dt.Width / 2, Integer), CType(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2, Integer) - CType(dt.Height / 2, Integer))

                    ' ShowDialog blocks until the picker closes. Only OK leads to a write; any
                    ' other result just disposes the dialog.
                    Dim obj_result As System.Windows.Forms.DialogResult = dt.ShowDialog

                    If obj_result = System.Windows.Forms.DialogResult.OK Then
                        Dim decAuswahl As Decimal = dt.Wert

                        ' A zero factor would divide by zero. Nothing is then written or
                        ' logged.
                        If cs.Faktor <> 0 Then
                        ' The chosen value is mapped back to raw units as round((Wert - Offset) /
                        ' Faktor). Example: Wert 3, Offset 0, Faktor 1 gives 3. Decimal.Round
                        ' rounds midpoints to even, and ToInt16 throws if the result is outside
                        ' the Short range.
                        Dim PVWert As Int16 = Decimal.ToInt16(Decimal.Round((decAuswahl - CDec(cs.Offset)) / cs.Faktor, 0))

                        Dim iJ As Integer
                        ' Each address bit goes to its own consecutive process word: bit iJ of
                        ' PVWert sets or clears bit 0 of the word at PV+iJ. With BitAnzahl 2 and
                        ' PVWert 2, the word at PV gets bit 0 cleared and the word at PV+1 gets
                        ' bit 0 set.
                        For iJ = 0 To cs.PVADResse.BitAnzahl - 1

                            ' The current word is read first, so its other bits are written back
                            ' unchanged.
                            Dim PWord As Short = ModGlobal.VDF(cs.PVADResse.GR, cs.PVADResse.PV + iJ).Wert
                            ' The And with 2^iJ is nonzero exactly when bit iJ of PVWert is set.
                            If PVWert And Math.Pow(2, iJ) Then
                                bBitNr = 0
                                PWord = [Global].SetBit16(PWord, bBitNr)
                            Else
                                bBitNr = 0
                                PWord = [Global].ClearBit16(PWord, bBitNr)
                            End If
                            ' PVADR is copied into a local, so changing PV here leaves
                            ' cs.PVADResse as it was.
                            Dim peAdresse As ModGlobal.PVADR = cs.PVADResse
                            peAdresse.PV = CType(cs.PVADResse.PV + iJ, Int16)

                            [Global].SchreibePV16(PWord, peAdresse, -1)
                        Next

                        ' The logged new value is the raw PVWert, not the displayed choice.
                        Dim c As CSteuerelement = CType(sender, CSteuerelement)
                        ModLOGGING.SysLog(LogType.SwitchClick, "BITSWITCH CLICK", Me.m_iBildIndex, c.Feldnummer, c.Feldname, strOldValue, PVWert.ToString, "")
                        End If
                    End If
                    ' The dialog is disposed whatever the result was.
                    dt.Dispose()

                Else
                    ' Text picker: the first estimate allows 24 pixels per option plus 8. It is
                    ' used only to pull the top up from the bottom of ModGlobal.fr.
                    Dim iHeight As Integer = ((iMaxBits - 0) * 24) + 8
                    Dim iTop As Integer = Top + cs.Top
                    If iTop + iHeight >= Me.Top + ModGlobal.fr.Height - iAbstand Then
                        iTop = Top + ModGlobal.fr.Height - iHeight - iAbstand
                    End If
                    If iTop < 0 Then iTop = 1

                    iScreenWidth = 140
                    Dim iLeft As Integer = Left + cs.Left
                    If iLeft + iScreenWidth >= Me.Left + Width Then
                        iLeft = CType(Left + cs.Left + cs.Width / 2, Integer)
                    End If

                    ' The final position is the centre of the switch in screen terms. For example,
                    ' form Left 100 with switch Left 50 and Width 80 gives x 190. The top also
                    ' adds StatusLeisteOffset.
                    iLeft = CType(Left + cs.Left + cs.Width / 2, Integer)
                    iTop = CType(Top + Me.StatusLeisteOffset + cs.Top + cs.Height / 2, Integer)

                    If iLeft < 0 Then iLeft = 1

                    Dim Position As Point = New Point(iLeft, iTop)

                    Dim dt As frmSchAusText = New frmSchAusText(Position)
                    Dim Felder As String

                    Dim m_bPB_Auswahl As CPbAuswahl


                    Dim iI As Integer
                    Dim FtNr As Integer

                    Dim strFt As String = ""

                    ' The first pass finds the longest field text, which sets a common width for
                    ' all buttons.
                    For iI = 0 To iMaxBits - 1

                        Felder = ""

                        ' iFeldtexte holds a text number per option. GetFieldtext takes the
                        ' language as AktuelleSprache + 1.
                        FtNr = cs.iFeldtexte(iI)

                        Felder = ModGlobal.GetFieldtext(FtNr, ModGlobal.Projekt.AktuelleSprache + 1)

                        If Felder.Length > strFt.Length Then
                            strFt = Felder
                        End If
                    Next


                    ' The measuring font uses the switch's font name with its size capped at 12
                    ' points, in regular style.
                    Dim ft As Single = cs.HoleSchriftart.Size
                    If ft > 12 Then ft = 12
                    Dim w As Integer = 100
                    Dim h As Single = ft + 2
                    Dim la As Single = ModGlobal.glbNumerischFaktor

                    Dim Tsize As SizeF
                    ' The measuring font is disposed right after use; only the size is kept.
                    Using fMess As New Font(cs.HoleSchriftart.Name, ft, FontStyle.Regular)
                        Tsize = m_Graphics.MeasureString(strFt, fMess)
                    End Using

                    ' The measured size is scaled by glbNumerischFaktor before the margins are
                    ' added.
                    Tsize.Width *= la
                    Tsize.Height *= la

                    ' Example: a measured size of 84×16 at factor 1 gives a width of 94, raised to
                    ' the minimum 100, and a height of 19, which is above the minimum 15.
                    w = Tsize.Width + 10
                    If w < 100 Then w = 100

                    h = Tsize.Height + 3
                    If h < 15 Then
                        h = 15
                    End If
                    Dim n As Integer

                    ' The second pass builds one button per option. Each button gets its text, the
                    ' switch's font, its colours and its index as Wertigkeit.
                    For iI = 0 To iMaxBits - 1
                        m_bPB_Auswahl = New CPbAuswahl

                        Felder = ""

                        FtNr = cs.iFeldtexte(iI)

                        Felder = ModGlobal.GetFieldtext(FtNr, ModGlobal.Projekt.AktuelleSprache + 1)

                        m_bPB_Auswahl.Feldtext = Felder

                        If Not cs.Symbole(iI) Is Nothing Then
                            m_bPB_Auswahl.Symbol = cs.Symbole(iI)
                        End If
                        m_bPB_Auswahl.AlsSymbol = cs.AlsSymbol
                        ' Buttons sit at x 20, spaced h+4 apart from y 8. With h 19 that gives y
                        ' 8, 31, 54 and so on.
                        m_bPB_Auswahl.Location = New Point(20, 8 + CType(iI * (h + 4), Integer))

                        m_bPB_Auswahl.Schriftart = cs.HoleSchriftart

                        'Obwohl m_bPB_Auswahl intern wenn SetFont ausgeführt wird aufgerufen wird
                        ' muss hier nochmal selber aufgerufen werden, da ich immernoch nicht weiß
                        ' warum die Eigenschaft Font nicht greift.


                        m_bPB_Auswahl.Size = New Size(w, h)
                        m_bPB_Auswahl.Vordergrund = cs.Vordergrundfarben(iI)
                        m_bPB_Auswahl.Hintergrundfarbe = cs.Hintergrundfarben(iI)
                        m_bPB_Auswahl.Wertigkeit = iI

                        ' n is a quarter of the button height, rounded down, e.g. 19 \ 4 = 4. The
                        ' labels below are shifted down by n relative to their button rows.
                        n = CType(h \ 4, Integer)

                        ' Only Label1 to Label8 exist, matching the cap of 8 options. Label i is
                        ' placed at y = n + 8 + i*(h+4), e.g. 12, 35 and 58 for h 19.
                        Select Case iI
                            Case 0
                                dt.Label1.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 1
                                dt.Label2.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 2
                                dt.Label3.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 3
                                dt.Label4.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 4
                                dt.Label5.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 5
                                dt.Label6.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 6
                                dt.Label7.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                            Case 7
                                dt.Label8.Location = New Point(0, CType(n + 8 + iI * (h + 4), Integer))
                        End Select

                        dt.Controls.Add(m_bPB_Auswahl)
                        AddHandler m_bPB_Auswahl.Click, AddressOf dt.b_Click
                    Next

                    ' The height runs to the last button's bottom plus the window frame (outer
                    ' height minus client height) plus 5. The width is w plus a 20-pixel margin on
                    ' both sides.
                    dt.Height = m_bPB_Auswahl.Location.Y + m_bPB_Auswahl.Height + dt.Height - dt.ClientRectangle.Height + 5
                    dt.Width = m_bPB_Auswahl.Location.X * 2 + m_bPB_Auswahl.Width

                    Dim obj_result As System.Windows.Forms.DialogResult = dt.ShowDialog
                    If obj_result = System.Windows.Forms.DialogResult.OK Then
                        Dim decAuswahl As Decimal = dt.Wert

                        If cs.Faktor <> 0 Then
                        ' This uses the same raw-value mapping and per-word bit 0 write as the
                        ' symbol picker.
                        Dim PVWert As Int16 = Decimal.ToInt16(Decimal.Round((decAuswahl - CDec(cs.Offset)) / cs.Faktor, 0))

                        Dim iJ As Integer
                        ' For each address bit, bit iJ of PVWert sets or clears bit 0 of the word
                        ' at PV+iJ, and the word is written back.
                        For iJ = 0 To cs.PVADResse.BitAnzahl - 1

                            Dim PWord As Short = ModGlobal.VDF(cs.PVADResse.GR, cs.PVADResse.PV + iJ).Wert
                            If PVWert And Math.Pow(2, iJ) Then
                                bBitNr = 0
                                PWord = [Global].SetBit16(PWord, bBitNr)
                            Else
                                bBitNr = 0
                                PWord = [Global].ClearBit16(PWord, bBitNr)
                            End If
                            Dim peAdresse As ModGlobal.PVADR = cs.PVADResse
                            peAdresse.PV = CType(cs.PVADResse.PV + iJ, Int16)

                            [Global].SchreibePV16(PWord, peAdresse, -1)
                        Next

                        Dim c As CSteuerelement = CType(sender, CSteuerelement)
                        ModLOGGING.SysLog(LogType.SwitchClick, "BITSWITCH CLICK", Me.m_iBildIndex, c.Feldnummer, c.Feldname, strOldValue, PVWert.ToString, "")
                        End If
                    End If
                    dt.Dispose()
                End If
            End If
            '=================================================================================================
            '=================================================================================================
            ModGlobal.glb_DesktopX = iDesktopXAlt
            ModGlobal.glb_DesktopY = iDesktopYAlt
            ' EingabeErfolgt runs for every click that passed the checks, whether a value was
            ' written or the dialog was cancelled.
            ModGlobal.EingabeErfolgt(cs.Feldnummer)

            ' Group lists get the value captured before the write, and blocked fields are left
            ' out.
            If ModGlobal.glb_GroupActiveMode Then
                If cs.FieldgroupableBlocked Then
                Else
                    SetGroupListValues(cs, strOldValue)
                End If
            End If

            If ModGlobal.GLB_GroupFieldsSimple Then
                If cs.FieldgroupableBlocked Then
                Else
                    SetGroupRectList(cs)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' A media field click only makes the field current, reports the input and logs it. The x and y
    ''' values are not used.
    ''' </summary>
    Public Sub Mediafeld_Click(ByVal sender As CMediaFeld, ByVal x As Integer, ByVal y As Integer)

        Dim cs As CMediaFeld = sender

        AktuellesEingabeFeld = cs.Feldnummer
        ModGlobal.EingabeErfolgt(cs.Feldnummer)

        Dim c As CSteuerelement = CType(sender, CSteuerelement)
        ' This log entry has type 2 and carries no old or new value.
        ModLOGGING.SysLog(2, "MEDIAFIELD CLICK", Me.m_iBildIndex, c.Feldnummer, c.Feldname, "", "", "")

    End Sub

    ''' <summary>
    ''' Re-adds the label text of each visible label whose layer is enabled in Layerwert, then
    ''' repaints the form. Unlike AdjustLabelLayerRefresh, it does not check the width of the
    ''' project layer word.
    ''' </summary>
    Public Sub AdjustLabelLayerRefreshScript(ByVal Layerwert As Integer)

        Try
            '==================================================================
            Dim ibeginadjustlayer As Long = Environment.TickCount

            Dim istart As Long = Environment.TickCount
            '==================================================================

            If labelliste.Count <= 0 Then
            Else

                Dim ctl As [Global].CControl = Nothing
                Dim iI As Integer

                '--- --- --- ---
                For iI = 0 To labelliste.Count - 1
                    ctl = CType(labelliste.Item(iI), [Global].CControl)

                    ' Hidden labels are skipped; their visibility is decided in AjustLayer.
                    If ctl.Visible Then
                        Dim shLayerNR As Integer = ctl.LayerNR
                        If shLayerNR > 0 Then
                            ' Layer n maps to bit n. Example: LayerNR 3 gives mask 8, and
                            ' Layerwert 10 (binary 1010) And 8 = 8, so the label is added. With
                            ' Layerwert 4 the result is 0.
                            Dim BinLayer As Integer = CType(2 ^ shLayerNR, Integer)
                            Dim iResult As Integer = Layerwert And BinLayer
                            If Not CBool(iResult) = False Then
                                BezeichnungHinzufügen(ctl)
                            Else
                                ' Layerwert 0 or -1 lets every layered label through.
                                If Layerwert = 0 Or Layerwert = -1 Then
                                    BezeichnungHinzufügen(ctl)
                                End If
                            End If
                        Else
                            BezeichnungHinzufügen(ctl)
                        End If
                    End If
                Next
                ' Refresh repaints at once; Invalidate then schedules another paint.
                Me.Refresh()
                Me.Invalidate()

            End If

        Catch ex As Exception
            ' Any exception is caught and discarded, so the caller carries on.
            Dim errorString As String = ex.ToString
            errorString = errorString
        End Try

    End Sub

    ''' <summary>
    ''' Same label pass as AdjustLabelLayerRefreshScript, but the layer test applies only when the
    ''' project layer word has 16 bits, and no repaint is forced. AjustLayer calls it after
    ''' visibility changes.
    ''' </summary>
    Public Sub AdjustLabelLayerRefresh(ByVal Layerwert As Integer)

        Try
            '==================================================================
            Dim ibeginadjustlayer As Long = Environment.TickCount

            Dim istart As Long = Environment.TickCount
            '==================================================================

            If labelliste.Count <= 0 Then
            Else

                Dim ctl As [Global].CControl = Nothing
                Dim iI As Integer

                '--- --- --- ---
                For iI = 0 To labelliste.Count - 1
                    ctl = CType(labelliste.Item(iI), [Global].CControl)

                    If ctl.Visible Then

                        ' Without a 16-bit layer word, every visible label is added whatever its
                        ' layer.
                        If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                            Dim shLayerNR As Integer = ctl.LayerNR
                            If shLayerNR > 0 Then
                                Dim BinLayer As Integer = CType(2 ^ shLayerNR, Integer)
                                Dim iResult As Integer = Layerwert And BinLayer
                                If Not CBool(iResult) = False Then
                                    BezeichnungHinzufügen(ctl)
                                Else
                                    If Layerwert = 0 Or Layerwert = -1 Then
                                        BezeichnungHinzufügen(ctl)
                                    End If
                                End If
                            Else
                                BezeichnungHinzufügen(ctl)
                            End If
                        Else
                            BezeichnungHinzufügen(ctl)
                        End If
                    Else
                        ctl.FeldNum = ctl.FeldNum
                    End If

                Next

            End If

        Catch ex As Exception
            Dim errorString As String = ex.ToString
            errorString = errorString
        End Try

    End Sub


    ''' <summary>
    ''' Tells whether layer LayerFeld is enabled in the current layer word. Fields with layer 0, and
    ''' projects without a 16-bit layer word, always count as in layer.
    ''' </summary>
    Public Function IsInLayer(ByRef LayerFeld As Byte) As Boolean

        If ModGlobal.Projekt.LayerSteuerwort.BitAnzahl = 16 Then
            Dim iLayerMask As Integer = ModGlobal.VDF(ModGlobal.Projekt.LayerSteuerwort.GR, ModGlobal.Projekt.LayerSteuerwort.PV).Wert
            If LayerFeld > 0 Then
                Dim iLayer1 As Long = CLng("&H" & Hex(iLayerMask))
                ' Example: layer word 6 (binary 0110) with LayerFeld 2 tests mask 4 and returns
                ' True; LayerFeld 3 tests mask 8 and returns False.
                Dim iLayerNR As Long = CLng(2 ^ LayerFeld)
                Dim iResult As Long = iLayer1 And iLayerNR
                If Not CBool(iResult) = False Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Applies a layer value to the form. It first forwards the value to the parent form, then sets
    ''' label and control visibility, and may reload the background and refresh labels. The stored
    ''' value in hm decides whether the form is invalidated.
    ''' </summary>
    Public Sub AjustLayer(ByVal Layerwert As Integer, ByVal HintergrundbildNeuLaden As Boolean)
        Dim ibeginadjustlayer As Long = Environment.TickCount

        Dim istart As Long = Environment.TickCount
        ' Automatic refresh is stopped while visibility changes, and the old setting is put back
        ' at the end.
        Dim bAutomatikAlt As Boolean = ModGlobal.m_Aktualisieren

        ModGlobal.m_Aktualisieren = False
        ModGlobal.BinAmLayerAktualisieren = True
        Dim renew As Boolean = False
        Try
            ' The parent form gets the same layer value first. Exceptions from it are caught and
            ' discarded.
            If m_ParentForm Is Nothing Then
            Else
                m_ParentForm.AjustLayer(Layerwert, HintergrundbildNeuLaden)
            End If
        Catch ex As Exception
        End Try

        If HintergrundbildNeuLaden Then
            SetzeHintergrundbild(False)
        End If

        '------------------------------------------------------------------------------------------------
        '==================================================================================
        ' Labels
        ' Sichtbarkeit auf Eingangswert im Steuerwort prüfen
        '==================================================================================

        'Das Folgende ist zur Darstellung der Bedienelemente
        If ModGlobal.Projekt.LayerSteuerwort.BitAnzahl = 16 Then
            Try
                ' The layer value used for the bit tests of labels and controls below.
                Dim iLayer As Long = CLng("&H" & Hex(Layerwert))
                If labelliste.Count <= 0 Then
                Else

                    Dim ctl As [Global].CControl
                    Dim iI As Integer

                    Dim bEaktualisieren As Boolean = False

                    '--- --- --- ---
                    For iI = 0 To labelliste.Count - 1
                        ctl = CType(labelliste.Item(iI), [Global].CControl)

                        Dim shLayerNR As Integer = ctl.LayerNR
                        ' Labels with layer 0 keep their current visibility here.
                        If shLayerNR > 0 Then
                            '1 2 4 8 16 32 64 128 256 512 1024 2048 4096 8192 16384 32768
                            Dim BinLayer As Long = CLng(2 ^ shLayerNR)
                            Dim iResult As Long = iLayer And BinLayer
                            ' The visibility is set from the layer bit, and a change is recorded
                            ' only when the state actually flips.
                            If Not CBool(iResult) = False Then
                                If Not ctl.Visible Then
                                    ctl.Visible = True
                                    bEaktualisieren = True
                                End If
                            Else
                                If ctl.Visible Then
                                    ctl.Visible = False
                                    bEaktualisieren = True
                                End If
                            End If
                        End If
                    Next

                    ' Only when some label changed: the background is reloaded without re-reading
                    ' the file argument, colour switches flagged NeedUpdate are refilled, and
                    ' label texts and transparent controls are refreshed for this layer value.
                    If bEaktualisieren Then
                        SetzeHintergrundbild(False)

                        Dim c As Control
                        For Each c In Me.Controls
                            If Not TypeOf c Is CALROZO.CFormFarbschalter Then Continue For
                            Dim ctlff As CALROZO.CFormFarbschalter = CType(c, CALROZO.CFormFarbschalter)
                            If ctlff.NeedUpdate Then
                                ctlff.NeedUpdate = False
                                ctlff.FillForce()
                            End If
                        Next
                        AdjustLabelLayerRefresh(Layerwert)
                        AdjustTransparentBackgroundControls(Layerwert)
                    End If

                End If

                '------------------------------------------------------------------------------------------------
                '------------------------------------------------------------------------------------------------
                Dim c1 As Control

                ' Second pass over all child controls. Line diagrams and picture formats are
                ' skipped, and other non-CSteuerelement controls are left alone.
                For Each c1 In Me.Controls

                    Dim iLayerNr As Integer

                    If TypeOf c1 Is CALROZO.CLinienDiagramm Then
                        Continue For
                    End If

                    If TypeOf c1 Is CALROZO.CBildFormat Then
                        Continue For
                    End If

                    If TypeOf c1 Is CALROZO.CSteuerelement Then
                        Dim ctlSTCL As CALROZO.CSteuerelement = CType(c1, CALROZO.CSteuerelement)

                        ' Controls whose Status is Invisible are hidden regardless of layer.
                        If Not ctlSTCL.Status.Invisible Then
                            'Bedienelemente

                            iLayerNr = ctlSTCL.LayerNR
                            ' A control with a layer is shown when its bit is set in the layer
                            ' value and hidden otherwise.
                            If iLayerNr > 0 Then
                                '1 2 4 8 16 32 64 128 256 512 1024 2048 4096 8192 16384 32768
                                Dim BinLayer As Long = CLng(2 ^ iLayerNr)
                                Dim iResult As Long = iLayer And BinLayer
                                If Not CBool(iResult) = False Then


                                    ' For a cTastenTransfer with a set bit, only renew is flagged
                                    ' when it is marked Sichtbar but hidden; its Visible is not
                                    ' changed here.
                                    If TypeOf c1 Is cTastenTransfer Then

                                        Dim tt As cTastenTransfer = CType(c1, cTastenTransfer)
                                        If tt.Sichtbar Then
                                            '--- --- --- ---
                                            If Not ctlSTCL.Visible Then
                                                renew = True
                                            End If
                                        End If

                                    Else
                                        If Not ctlSTCL.Visible Then
                                            ' Tables are shown only when initialised and not in
                                            ' READONLY mode; otherwise they stay hidden.
                                            If TypeOf c1 Is CALROZO.CTabelle Then
                                                Dim tb As CALROZO.CTabelle = CType(c1, CALROZO.CTabelle)
                                                If tb.isInited Then
                                                    If tb.Modus = CALROZO.CTabelle.Modes.READONLY Then
                                                    Else
                                                        ctlSTCL.Visible = True
                                                        renew = True
                                                    End If
                                                End If
                                            Else
                                                ctlSTCL.Visible = True
                                                renew = True
                                            End If
                                        End If
                                    End If

                                    ' Colour switches in an enabled layer are refilled even when
                                    ' their visibility did not change.
                                    If TypeOf c1 Is CALROZO.CFormFarbschalter Then
                                        Dim ctl1 As CALROZO.CFormFarbschalter = CType(c1, CALROZO.CFormFarbschalter)
                                        ctl1.FillForce()
                                    End If
                                Else
                                    'Bedienelemente
                                    '--- --- --- ---
                                    If ctlSTCL.Visible Then
                                        ' When a control is hidden, only its rectangle is
                                        ' invalidated, so the area behind it is repainted.
                                        ctlSTCL.Visible = False
                                        Dim u As New Rectangle
                                        u.X = ctlSTCL.Left
                                        u.Y = ctlSTCL.Top
                                        u.Width = ctlSTCL.Width
                                        u.Height = ctlSTCL.Height
                                        renew = True
                                        Me.Invalidate(u)
                                    End If
                                End If
                                '--- --- --- ---
                            Else

                                ' Controls without a layer are treated as always enabled. A
                                ' cTastenTransfer is shown only when marked Sichtbar, and tables
                                ' follow the same rule as above.
                                If TypeOf c1 Is CALROZO.cTastenTransfer Then
                                    Dim tt As CALROZO.cTastenTransfer = CType(c1, CALROZO.cTastenTransfer)
                                    If tt.Sichtbar Then
                                        If Not ctlSTCL.Visible Then
                                            ctlSTCL.Visible = True
                                            renew = True
                                        End If
                                    End If
                                Else
                                    If Not ctlSTCL.Visible Then
                                        If TypeOf c1 Is CALROZO.CTabelle Then
                                            Dim tb As CALROZO.CTabelle = CType(c1, CALROZO.CTabelle)
                                            If tb.isInited Then
                                                If tb.Modus = CALROZO.CTabelle.Modes.READONLY Then
                                                Else
                                                    ctlSTCL.Visible = True
                                                    renew = True
                                                End If
                                            End If
                                        Else
                                            ctlSTCL.Visible = True
                                            renew = True
                                        End If
                                    End If

                                    If TypeOf c1 Is CALROZO.CFormFarbschalter Then
                                        Dim ctl1 As CALROZO.CFormFarbschalter = CType(c1, CALROZO.CFormFarbschalter)
                                        ctl1.FillForce()
                                    End If
                                End If
                            End If

                        Else
                            ' Status-invisible controls are hidden even if they were visible.
                            If ctlSTCL.Visible Then
                                ctlSTCL.Visible = False
                            End If
                        End If
                    End If

                Next

                istart = Environment.TickCount

                If renew Then
                    ' When any control was shown or hidden, the list of input fields is rebuilt so
                    ' that it matches the visible set.
                    EingabeFeldListeAnlegen()
                End If

            Catch ex As Exception
                ' Errors in this pass are shown in a message box. The flag restore at the end
                ' still runs.
                MsgBox("error Adjust Layer" & vbNewLine & "" & ex.ToString)
            End Try

        Else

            ' Without a 16-bit layer word, layers are ignored. Every CSteuerelement except tables
            ' and picture formats is shown unless its Status is Invisible, and a cTastenTransfer
            ' follows its Sichtbar flag.
            Dim c As Control
            For Each c In Me.Controls
                Try
                    If TypeOf c Is CSteuerelement Then
                        If TypeOf c Is CTabelle OrElse TypeOf c Is CALROZO.CBildFormat Then
                        Else
                            If TypeOf c Is cTastenTransfer Then
                                Dim tt As cTastenTransfer = CType(c, cTastenTransfer)
                                ' Here cTastenTransfer visibility is set directly from Sichtbar,
                                ' so it can also be hidden.
                                c.Visible = tt.Sichtbar
                            Else
                                If Not CType(c, CALROZO.CSteuerelement).Status.Invisible Then
                                    c.Visible = True
                                End If
                            End If

                            If TypeOf c Is CALROZO.CSteuerelement Then
                                Dim sc As CALROZO.CSteuerelement = CType(c, CALROZO.CSteuerelement)
                                ' ChangedFlag is set before Aktualisieren so the control redraws
                                ' its value.
                                sc.ChangedFlag = True
                                sc.Aktualisieren()
                            End If
                        End If

                        If TypeOf c Is CALROZO.CFormFarbschalter Then
                            Dim ctl1 As CALROZO.CFormFarbschalter = CType(c, CALROZO.CFormFarbschalter)
                            ctl1.FillForce()
                        End If
                    End If
                Catch ex As Exception
                    Dim errorString As String = ex.ToString
                    errorString = errorString
                End Try
            Next
        End If

        ' After a background reload, labels are refreshed for this value, and transparent controls
        ' with -1.
        If HintergrundbildNeuLaden Then
            AdjustLabelLayerRefresh(Layerwert)
            AdjustTransparentBackgroundControls(-1)
        End If

        ' The flags set at the start are restored before the change check, so an early return
        ' leaves them in order.
        ModGlobal.BinAmLayerAktualisieren = False
        ModGlobal.m_Aktualisieren = bAutomatikAlt

        ' When the value equals the one stored last time, the colour switch flag is cleared and
        ' the method returns without invalidating. For example, two calls with 5 invalidate only
        ' once.
        If hm <> Layerwert Then
            hm = Layerwert
        Else
            GlbFormFarbschalterGeändert = False
            Exit Sub
        End If

        Me.Invalidate()
        If renew Then
            GlbFormFarbschalterGeändert = True
        End If
    End Sub

    Public Sub ZOrder()

    End Sub

End Class
