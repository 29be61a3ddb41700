' Handles clicks on switch controls and key-transfer buttons on the runtime form. Schalter_Click
' works on a process variable or an internal array element and takes one of three paths. For a
' 1-bit field it toggles the bit in place. For a range with at most one selectable value it flips
' between the minimum and the alternate value. Otherwise it opens a modal picker of symbols or
' texts and writes the chosen value back. Every path that writes a value logs the change through
' SysLog and reports the input to ModGlobal.EingabeErfolgt. Tastentransfer_Click maps special
' %-codes to built-in windows and sends any other code as keystrokes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.Data
Imports System.Data.OleDb

Partial Public Class frmRuntime

    Inherits System.Windows.Forms.Form

    Sub Schalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' ShowCursor(0) is the Win32 call with FALSE, which lowers the cursor display counter so
        ' the pointer stays hidden on a mouse-less setup.
        If MouseUnsichtbar Then ModAPIWrapper.ShowCursor(0)
        Dim b As CSchalter = ((CType(sender, CSchalter)))


        Dim i As Integer
        Dim akt_wert As String
        Dim bInternalArray As Boolean

        Dim bbytArray() As Byte
        Dim bytStart As Byte
        Dim bytLength As Byte
        Dim int_wert As Integer




        ' The base click is raised before any filtering, so subscribers are notified even for
        ' non-input switches or clicks swallowed by the touch logic below.
        MyBase.OnClick(e) 'raise the event for those who are connected to it

        'Eingabefeld ja/nein
        If Not b.Eingabefeld Then Exit Sub

        'muss auch vom current element benützt werden
        If b.TouchClicked Then
            ' A touch sequence produces a second Click after TouchUpHandled has already triggered
            ' one. That second click is absorbed here, and the three touch flags are cleared so
            ' the next real click is processed.
            b.TouchClicked = False
            b.TouchDownHandled = False
            b.TouchUpHandled = False
            Exit Sub

        Else
            'Touchcontrols triggering the event
            If b.TouchUpHandled Then
                ' Marking TouchClicked makes the duplicate click that follows a touch release exit
                ' through the branch above.
                b.TouchClicked = True
            End If

            ' Remembers which field is being edited before any early exit, so the current-element
            ' logic sees the switch even when no value is written.
            AktuellesEingabeFeld = b.Feldnummer

        End If


        ' A switch without bits has no value to change. It only counts as an input and returns
        ' before group mode, password checks or writing.
        If b.PVADResse.BitAnzahl = 0 Then Call ModGlobal.EingabeErfolgt(b.Feldnummer) : Exit Sub

        'GroupMode active ?
        If glb_GroupEditMode Then

            'automatishc select control as group control if not via blocked
            b.GroupMode_Choosen = Not (b.GroupMode_Choosen)
            ' In group edit mode a click only toggles membership. A blocked switch can be
            ' deselected but never selected, and nothing is written to the variable.
            If b.GroupMode_Choosen = True Then


                If b.FieldgroupableBlocked Then b.GroupMode_Choosen = False

            End If

            ' Invalidate repaints the switch so its group selection marking reflects the new
            ' state.
            b.Invalidate()
            Exit Sub

        End If

        'Passworeingabe?
        If b.Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
            ' Without the required permission level the click ends silently. Nothing is written,
            ' logged or reported as input.
            If BerechtigungVorhanden(b.Passwort) = False Then
                Exit Sub
            End If
        End If

        'aktuellen Wert der PV oder des internen Arrays lesen
        bInternalArray = False
        ' VDF holds the variable definition indexed by group and variable number. Its type decides
        ' whether reads and writes go to ht_ARRAY/cScriptVdf or to the process variable.
        If VDF(b.PVADResse.GR, b.PVADResse.PV).VariablenTyp = VariablenTypen.VT_INTERNES_ARRAY Then
            bInternalArray = True
        End If
        ' akt_wert holds the displayed value before the change. It is logged as the old value and
        ' passed to the group list functions.
        akt_wert = b.PVWert.ToString

        'Neuen Wert berechnen
        int_wert = [Global].GetBits16(LesePV16(b.PVADResse), b.PVADResse.Offset, 1)

        ' The 1-bit path reads the current bit into int_wert before writing, only to choose the
        ' log direction. For example, offset 3 and a word of 8 gives int_wert 1, which is logged
        ' as "1" to "0".
        If b.PVADResse.BitAnzahl = 1 Then

            'Bit kippen
            i = 0
            If bInternalArray Then
                ' The array key is group and variable number, each padded to three digits. Group
                ' 5, variable 12 gives "005012".
                Dim strArrayKey As String = Format(b.PVADResse.GR, "000") & Format(b.PVADResse.PV, "000")
                If ht_ARRAY.ContainsKey(strArrayKey) Then
                    Dim aht_item_structure As New ht_ARRAY_Content_Structure
                    Dim struct_key As Object
                    struct_key = ht_ARRAY.Item(strArrayKey)
                    If struct_key Is Nothing Then
                        aht_item_structure = Nothing
                    Else
                        aht_item_structure = CType(struct_key, ht_ARRAY_Content_Structure)
                    End If

                    Dim idx As Integer = 0
                    ' An ArrayItem past the end is clamped to the last element. An array of length
                    ' 4 with ArrayItem 9 reads INT_ARRAY(3).
                    idx = b.ArrayItem
                    If idx >= aht_item_structure.INT_ARRAY.Length Then idx = aht_item_structure.INT_ARRAY.Length - 1
                    i = aht_item_structure.INT_ARRAY(idx)
                    ' XOR with the shifted mask flips only the addressed bit. Value 6 (binary 110)
                    ' with offset 1 becomes 4 (binary 100).
                    i = i Xor (1 << b.PVADResse.Offset)

                End If

            Else
                Dim iCalc As Integer
                ' For a process variable the bit is flipped in the stored word value held in VDF,
                ' not in the freshly read int_wert.
                iCalc = (CLng(VDF(b.PVADResse.GR, b.PVADResse.PV).Wert) Xor (1 << b.PVADResse.Offset))

                i = iCalc
            End If

            ' Taking the first two little-endian bytes keeps the low 16 bits as a signed Short. An
            ' Integer of 40000 becomes -25536, which has the same bit pattern.
            bbytArray = BitConverter.GetBytes(i)
            Dim iOutValue As Short = BitConverter.ToInt16(bbytArray, 0)

            Dim PVADResse As PVADR
            PVADResse = b.PVADResse
            ' A copy of the address widened to 16 bits makes SchreibePV16 write the whole word.
            ' This matters because i already contains every other bit unchanged.
            PVADResse.BitAnzahl = 16

            If bInternalArray Then
                ' Internal arrays are written through the script variable table at the switch's
                ' element index rather than through SchreibePV16.
                cScriptVdf.WriteArrayItem(b.PVADResse.GR, b.PVADResse.PV, b.ArrayItem, CInt(iOutValue))
            Else
                SchreibePV16(iOutValue, PVADResse, -1)
            End If

            ' The same sender is viewed as the CSteuerelement base type to get the field number
            ' and name for the log entry.
            Dim c As CSteuerelement = CType(sender, CSteuerelement)

            If int_wert = 0 Then
                ' The old/new texts come from the bit as read before the write, so they show the
                ' transition the click caused.
                SysLog(LogType.SwitchClick, "SWITCH CLICK", m_iBildIndex, c.Feldnummer, c.Feldname, "0", "1", "")
            Else
                SysLog(LogType.SwitchClick, "SWITCH CLICK", m_iBildIndex, c.Feldnummer, c.Feldname, "1", "0", "")
            End If

        Else                                                     'Bits>1

            ' From here on values are treated as an exclusive range [MinOverall, MaxOverall). The
            ' upper bound starts at 2^BitAnzahl, so 3 bits give 0..7 with MaxOverall 8.
            Dim MaxOverall As Integer  'Maximaler Wert aller Elemente
            Dim MinOverall As Integer   'Minimaler Wert aller Elemente

            MaxOverall = CInt(System.Math.Pow(2, b.PVADResse.BitAnzahl))
            MinOverall = 0

            If b.MinAdresse.BitAnzahl > 0 Then
                Dim PV_WERT As Short

                ' Optional minimum: the bit field at MinAdresse is read from its variable, so the
                ' lower bound can change at runtime.
                PV_WERT = CShort(LesePVA(b.MinAdresse))
                bytStart = b.MinAdresse.Offset
                bytLength = b.MinAdresse.BitAnzahl
                MinOverall = [Global].GetBits16(PV_WERT, bytStart, bytLength)
            End If

            If b.MaxAdresse.BitAnzahl > 0 Then

                Dim PV_WERT As Short = CShort(LesePVA(b.MaxAdresse))
                bytStart = b.MaxAdresse.Offset
                bytLength = b.MaxAdresse.BitAnzahl
                ' The maximum read from MaxAdresse is inclusive. A stored 5 becomes the exclusive
                ' bound 6 after the increment below. A maximum not above the minimum cancels the
                ' click with no write and no input report.
                MaxOverall = [Global].GetBits16(PV_WERT, bytStart, bytLength)

                If MaxOverall <= MinOverall Then Exit Sub
                MaxOverall += 1

            End If

            'Max Anzahl von 8 kann überschrieben werden
            If MaxOverall > 8 Then MaxOverall = 8

            ' Clamping keeps the range within the eight selectable slots. It also ensures
            ' MinOverall never exceeds MaxOverall, so an empty range cannot reverse the loops
            ' below.
            If MaxOverall < 0 Then MaxOverall = 0
            If MinOverall >= MaxOverall Then MinOverall = MaxOverall
            If MinOverall < 0 Then MinOverall = 0

            Dim iActual_max_overall As Integer
            ' iActual_max_overall is the highest offset above the minimum. It is below 1 when at
            ' most one value lies in the range, for example Min 3, Max 4 gives 0. That case
            ' becomes a direct toggle instead of a picker.
            iActual_max_overall = (MaxOverall - 1) - MinOverall
            If iActual_max_overall < 1 Then
                If MaxOverall > 0 Then
                    ' Forcing MaxOverall to 1 makes the alternate value 1 - MinOverall in the
                    ' toggle below. With Min 0 the switch alternates between 0 and 1.
                    MaxOverall = 1
                End If

                Dim biValue As Short

                If bInternalArray Then

                    Dim strArrayKey As String = Format(b.PVADResse.GR, "000") & Format(b.PVADResse.PV, "000")
                    If ht_ARRAY.ContainsKey(strArrayKey) Then
                        Dim aht_item_structure As New ht_ARRAY_Content_Structure
                        Dim struct_key As Object
                        struct_key = ht_ARRAY.Item(strArrayKey)
                        If struct_key Is Nothing Then
                            aht_item_structure = Nothing
                        Else
                            aht_item_structure = CType(struct_key, ht_ARRAY_Content_Structure)
                        End If

                        Dim idx As Integer = 0
                        idx = b.ArrayItem
                        If idx >= aht_item_structure.INT_ARRAY.Length Then idx = aht_item_structure.INT_ARRAY.Length - 1

                        ' biValue is replaced from akt_wert further down. What lasts from this
                        ' branch is that akt_wert becomes the extracted bit field when the field
                        ' is narrower than 16 bits.
                        biValue = CShort(aht_item_structure.INT_ARRAY(idx))

                        If b.PVADResse.BitAnzahl = 16 Then

                        Else
                            Dim int_old_index As Integer
                            bytStart = b.PVADResse.Offset
                            bytLength = b.PVADResse.BitAnzahl
                            ' GetBits16 extracts BitAnzahl bits starting at Offset. With offset 2,
                            ' length 2 and word 12 (binary 1100), it yields 3.
                            int_old_index = [Global].GetBits16(biValue, bytStart, bytLength)
                            akt_wert = int_old_index
                        End If
                    End If

                Else
                    biValue = LesePV16(b.PVADResse)
                End If

                ' The displayed value is rebuilt from the old value plus the switch Offset, then
                ' scaled by Faktor when it is neither 0 nor 1. This puts it in the same units as
                ' MinOverall for the comparison.
                biValue = (CDbl(akt_wert) + b.Offset)

                If b.Faktor <> 0 And b.Faktor <> 1 Then
                    biValue = CShort(CLng((CLng(biValue) * b.Faktor)))
                End If
                Dim ioutvalue As Short

                ' At the minimum the output jumps to MaxOverall - MinOverall. At any other value
                ' it falls back to MinOverall, so repeated clicks alternate between the two.
                If biValue = MinOverall Then
                    'toggle from minimal value to maximum
                    ioutvalue = (MaxOverall - MinOverall)

                Else
                    ioutvalue = MinOverall
                End If

                If b.Faktor <> 0 And b.Faktor <> 1 Then
                    ' The inverse of the display scaling converts back to the raw stored value.
                    ' Faktor 2 and output 1 gives CShort(0.5), which rounds to 0.
                    ioutvalue = CShort(ioutvalue / b.Faktor)
                End If

                ioutvalue = CShort(ioutvalue - b.Offset)

                If bInternalArray Then
                    cScriptVdf.WriteArrayItem(b.PVADResse.GR, b.PVADResse.PV, b.ArrayItem, CInt(ioutvalue))
                    ' Array writes return here, which skips the log entry, the input report and
                    ' the group list updates done for process variables.
                    Return
                End If

                SchreibePV16(ioutvalue, b.PVADResse, -1)

                Dim c As CSteuerelement = CType(sender, CSteuerelement)
                SysLog(LogType.SwitchClick, "SWITCH CLICK", m_iBildIndex, c.Feldnummer, c.Feldname, akt_wert, CStr(ioutvalue), "")


                ' This branch reports the input and updates the group lists itself, then exits.
                ' The shared tail at the end of the method therefore does not run a second time.
                Call ModGlobal.EingabeErfolgt(b.Feldnummer)

                'wenn Gruppe aktiv, dann Wert in Liste speichern
                If ModGlobal.glb_GroupActiveMode Then
                    If Not b.FieldgroupableBlocked Then
                        ' The group list receives the value from before the click, taken from
                        ' akt_wert.
                        SetGroupListValues(b, CDbl(akt_wert))
                    End If
                End If


                If GLB_GroupFieldsSimple Then
                    If Not b.FieldgroupableBlocked Then
                        ' In simple group mode the switch rectangle is recorded for non-blocked
                        ' fields, as in the shared tail.
                        SetGroupRectList(b)
                    End If
                End If

                Exit Sub
            End If

            'Bild mit allen Feldern ausgeben lassen

            Dim frm_height As Integer
            ' iEintraege counts the choices shown in the symbol popup and is capped at five for
            ' the height fit.
            Dim iEintraege As Integer ' Index Wertigkeit des Schalters
            Dim ypos As Integer
            Dim xpos As Integer

            'window border and titlebar height
            Dim iBorderAdjustY As Integer = 40
            'window border and titlebar width
            Dim iBorderAdjustX As Integer = 110 'window border and titlebar width


            'Adjusting for Screen resize of Screen 240x320

            Dim iOldDestopXAdj As Integer = glb_DesktopX
            ' The global desktop origin is saved and temporarily set to this form's position. The
            ' text popup centres itself relative to it, and the old values are restored after
            ' either popup closes.
            Dim iOldDestopYAdj As Integer = glb_DesktopY

            glb_DesktopX = Me.Left
            glb_DesktopY = Me.Top

            Dim screenfactor As Single
            screenfactor = glbNumerischFaktor
            ' The scale factor is clamped to 1..4. For example, a factor of 6 still lays out
            ' 32-pixel symbols at 128 pixels, not 192.
            If screenfactor < 1.0F Then
                screenfactor = 1.0F
            End If
            If screenfactor > 4.0F Then
                screenfactor = 4.0F
            End If


            'Icons als Switchhintergrund?
            If b.AlsSymbol Then
                ' The popup starts level with the switch's top edge, measured in screen
                ' coordinates via the form position.
                ypos = Me.Top + b.Top
                'Wieviele Einträge müssen angehängt werden
                iEintraege = (MaxOverall - MinOverall)
                'max 5
                If iEintraege > 5 Then
                    ' More than five choices widen the horizontal margin to 64 pixels times the
                    ' factor, leaving room for the second column.
                    iEintraege = 5
                    'viereinhalb mm = 64 pixel bei 96 dpi screens
                    iBorderAdjustX = CInt(64.0F * screenfactor)
                End If
                'oberste möglichkeit = 8 pixel + 5 echte möglichkeiten 32 pixel breit
                If ypos + (iEintraege * (32.0F * screenfactor) + 8.0F) < Me.Top + Me.Height - iBorderAdjustY Then
                Else
                    ' If the stack of 32-pixel symbols plus 8 pixels would pass the form bottom
                    ' less the title allowance, the popup is moved up. At factor 1 with four
                    ' choices the needed height is 136 pixels.
                    ypos = (Me.Top + Me.Height) - CInt(iEintraege * (32.0F * screenfactor) + 8.0F) - iBorderAdjustY
                End If

                xpos = Me.Left + b.Left
                'nicht ganz in der X Richtung ausführen ?
                If xpos + iBorderAdjustX < Me.Left + Me.Width Then
                Else
                    ' The popup is pushed left so its assumed width stays inside the form.
                    ' Negative results are then set to 1 so it stays on screen.
                    xpos = Me.Left + (Me.Width - iBorderAdjustX)
                End If
                If xpos < 0 Then xpos = 1
                If ypos < 0 Then ypos = 1

                Dim oFRMSchAusBild As frmSchAusBild
                oFRMSchAusBild = New frmSchAusBild(New Point(xpos, ypos))

                If MaxOverall > 0 Then
                    If MinOverall > 0 Or MaxOverall < 1 Then
                        oFRMSchAusBild.Label1.Visible = False
                    Else
                        ' Label k is shown only if value k-1 is in [MinOverall, MaxOverall).
                        ' Labels 1-4 form the left column 34 scaled pixels apart, and labels 5-8
                        ' mirror them in the right column.
                        oFRMSchAusBild.Label1.Location = New Point(1, CInt(17.0 * screenfactor))
                    End If
                    If MinOverall > 1 Or MaxOverall < 2 Then
                        oFRMSchAusBild.Label2.Visible = False
                    Else
                        oFRMSchAusBild.Label2.Location = New Point(1, CInt(51.0 * screenfactor))
                    End If
                    If MinOverall > 2 Or MaxOverall < 3 Then
                        oFRMSchAusBild.Label3.Visible = False
                    Else
                        oFRMSchAusBild.Label3.Location = New Point(1, CInt(85.0 * screenfactor))
                    End If
                    If MinOverall > 3 Or MaxOverall < 4 Then
                        oFRMSchAusBild.Label4.Visible = False
                    Else
                        oFRMSchAusBild.Label4.Location = New Point(1, CInt(119.0 * screenfactor))
                    End If
                    If MinOverall > 4 Or MaxOverall < 5 Then
                        oFRMSchAusBild.Label5.Visible = False
                    Else
                        oFRMSchAusBild.Label5.Location = New Point(CInt(24.0F + 34.0F * screenfactor), CInt(17.0 * screenfactor))
                    End If
                    If MinOverall > 5 Or MaxOverall < 6 Then
                        oFRMSchAusBild.Label6.Visible = False
                    Else
                        oFRMSchAusBild.Label6.Location = New Point(CInt(24.0F + 34.0F * screenfactor), CInt(51.0 * screenfactor))
                    End If
                    If MinOverall > 6 Or MaxOverall < 7 Then
                        oFRMSchAusBild.Label7.Visible = False
                    Else
                        oFRMSchAusBild.Label7.Location = New Point(CInt(24.0F + 34.0F * screenfactor), CInt(85.0 * screenfactor))
                    End If
                    If MinOverall > 7 Or MaxOverall < 8 Then
                        oFRMSchAusBild.Label8.Visible = False
                    Else
                        oFRMSchAusBild.Label8.Location = New Point(CInt(24.0F + 34.0F * screenfactor), CInt(119.0 * screenfactor))
                    End If
                End If

                Dim hk As Integer = 0
                Dim o As PictureBox = Nothing
                ' One picker box is created per selectable value. The loop variable is the actual
                ' value, so a symbol or colour array index equals the value it represents.
                For i = MinOverall To MaxOverall - 1

                    Dim f As CPbAuswahl = Nothing
                    o = New CPbAuswahl


                    f = CType(o, CPbAuswahl)

                    If Not b.Symbole(i) Is Nothing Then
                        f.Symbol = b.Symbole(i)
                    Else
                        ' Values without a configured symbol get a generated bitmap built from the
                        ' value's text.
                        f.Symbol = GetLeereBitmap(i.ToString)
                    End If
                    f.AlsSymbol = b.AlsSymbol

                    If i <= 3 Then
                        ' Values 0-3 stack in the left column and 4-7 in the right, each 34 scaled
                        ' pixels apart. At factor 1, value 2 lands at y 76 and value 5 at x 78, y
                        ' 42.
                        o.Location = New Point(22, CInt(8.0F + ((i) * 34 * screenfactor)))
                    Else
                        o.Location = New Point(CInt(44.0F + 34.0F * screenfactor), CInt(8.0F + ((i - 4) * 34 * screenfactor)))
                    End If

                    f.Size = New Size(CInt(32.0F * screenfactor), CInt(32.0F * screenfactor))

                    f.Vordergrund = b.Vordergrundfarben(i)
                    f.Hintergrundfarbe = b.Hintergrundfarben(i)
                    f.Wertigkeit = i
                    ' Both Wertigkeit and Tag carry the value. The hotkey counts from 0 regardless
                    ' of MinOverall, so with Min 2 the first box gets hotkey 0.
                    CType(f, Control).Tag = i
                    f.HotKey = hk
                    hk += 1


                    oFRMSchAusBild.Controls.Add(o)
                    f = Nothing

                    ' Every box feeds the popup's b_Click, which is expected to set Wert and close
                    ' the dialog.
                    AddHandler o.Click, AddressOf oFRMSchAusBild.b_Click 'addhandler to each contol 31.8.11

                Next


                ' The size derived from the last box is replaced by the fixed sizing below.
                Dim y As Integer = CType(o, Control).Location.Y + ((o).Height + CType(oFRMSchAusBild, Control).Height - CType(oFRMSchAusBild, Control).ClientRectangle.Height)
                Dim xx As Integer = (CType(o, Control).Location.X + (o).Width)

                If MaxOverall < 5 Then
                    xx = (CInt(34.0F * screenfactor)) + CType(oFRMSchAusBild.Label1, Control).Width + 5
                    ' Up to four values use one column whose height is MaxOverall rows of 34
                    ' scaled pixels plus 10. At factor 1 with MaxOverall 3 this gives 132. Larger
                    ' ranges use two columns four rows high.
                    y = CInt(MaxOverall * ((34.0F * screenfactor) + 10))
                Else
                    xx = (CInt(68.0F * screenfactor)) + ((CType(oFRMSchAusBild.Label1, Control).Width) * 2) + 20
                    y = CInt(4 * ((34.0F * screenfactor) + 10))
                End If

                CType(oFRMSchAusBild, Control).Height = y
                CType(oFRMSchAusBild, Control).Width = xx

                Dim rc As DialogResult = oFRMSchAusBild.ShowDialog()

                If rc = DialogResult.OK Then

                    ' The chosen value is in display units and is converted back to raw. Faktor 0
                    ' means no scaling. Wert 3, Offset 1, Faktor 2 gives 1, and Math.Round on
                    ' Decimal rounds halves to even, so 2.5 becomes 2.
                    Dim dblNewPvValue As Decimal = CDec(oFRMSchAusBild.Wert)
                    Dim newPvValue As Short

                    If b.Faktor = 0 Then
                        newPvValue = CType(Math.Round(dblNewPvValue - CDec(b.Offset), 0), Short)
                    Else
                        newPvValue = CType(Math.Round((dblNewPvValue - CDec(b.Offset)) / b.Faktor, 0), Short)
                    End If

                    If bInternalArray Then
                        cScriptVdf.WriteArrayItem(b.PVADResse.GR, b.PVADResse.PV, b.ArrayItem, CInt(newPvValue))
                    Else
                        SchreibePV16(newPvValue, b.PVADResse, -1)
                    End If

                    Dim c As CSteuerelement = CType(sender, CSteuerelement)
                    ' Aktualisieren is called so the switch redraws with the new value. The text
                    ' popup path below does not call it.
                    c.Aktualisieren()

                    SysLog(LogType.SwitchClick, "SWITCH CLICK", m_iBildIndex, c.Feldnummer, c.Feldname, akt_wert, CStr(newPvValue), "")


                End If

                ' Disposing after ShowDialog frees the modal popup and the picker boxes it
                ' contains.
                oFRMSchAusBild.Dispose()
                oFRMSchAusBild = Nothing

            Else  'sind alle Felder Darstellung

                Dim MaxItems As Integer
                ' In the text list each value gets 24 pixels plus 8 of margin when fitting the
                ' popup vertically. Five values need 128 pixels.
                MaxItems = (MaxOverall - MinOverall)


                'Hoehe anhand der Anzahl Eintraege
                frm_height = (MaxItems * 24) + 8

                'fuer jeden Eintrag 12 Punkte
                'immer am Schalter oberen Rand orientieren
                ypos = Me.Top + b.Top
                'Hoehe des Desktops


                'gemessen am Parent!
                If ypos + frm_height < (Me.Top + fr.Height) - iBorderAdjustY Then
                Else
                    ' The fit is checked against fr.Height rather than this form's height, with
                    ' the same 40-pixel allowance.
                    ypos = ((Me.Top + fr.Height) - frm_height) - iBorderAdjustY
                End If

                If ypos < 0 Then ypos = 1

                ' The text popup assumes a width of 140 pixels when keeping it inside the form
                ' horizontally.
                iBorderAdjustX = 140
                xpos = Me.Left + b.Left
                'nicht ganz in der X Richtung ausführen ?
                If xpos + iBorderAdjustX < Me.Left + Me.Width Then
                Else
                    xpos = (Me.Left + Me.Width) - iBorderAdjustX
                End If
                If xpos < 0 Then xpos = 1

                'Einfache Auswahl von Text
                Dim oFRMSchAusText As frmSchAusText
                oFRMSchAusText = New frmSchAusText(New Point(xpos, ypos))


                Dim bi As New CPbAuswahl
                Dim fSchriftGroesse As Single

                fSchriftGroesse = b.HoleSchriftart.Size

                ' The switch font is scaled like the symbols and floored at 8 points, so tiny
                ' source fonts stay legible.
                fSchriftGroesse = fSchriftGroesse * screenfactor
                If fSchriftGroesse < 8 Then fSchriftGroesse = 8.0F

                'Pre Calculate the right size for all the items
                Dim ItemWidth As Integer = 100 'in Pixel
                Dim ItemHeight As Single = fSchriftGroesse + 2.0F   'in Pixel
                Dim ia As Integer
                ' This pre-pass measures every text so all items share one width. The height is
                ' taken from the last non-empty text measured, not the tallest.
                For ia = MinOverall To (MaxOverall - 1)
                    Dim s As String = ""
                    Dim iFldTxtidx As Integer
                    iFldTxtidx = b.iFeldtexte(ia)
                    s = ModGlobal.GetFieldtext(iFldTxtidx, Projekt.AktuelleSprache + 1)
                    If s.Length > 0 Then
                        Dim sizef As System.Drawing.SizeF
                        Using fntMessen As New Font(b.HoleSchriftart.Name, fSchriftGroesse, FontStyle.Regular)
                            sizef = m_Graphics.MeasureString(s, fntMessen)
                        End Using
                        ' The measured size is multiplied by the factor again even though the font
                        ' was already scaled. At factor 2 a 60-pixel text counts as 120.
                        sizef.Width = sizef.Width * screenfactor
                        sizef.Height = sizef.Height * screenfactor

                        If sizef.Width > ItemWidth Then
                            ItemWidth = CInt(sizef.Width)
                        End If

                        ItemHeight = sizef.Height + 3.0F

                    End If

                Next
                ' Ten pixels of padding are added, then the floors of 100 by 12 pixels are
                ' applied. The popup therefore stays usable when all texts are empty.
                ItemWidth = ItemWidth + 10
                If ItemWidth < 100 Then ItemWidth = 100
                If ItemHeight < 12 Then ItemHeight = 12

                Dim hk As Integer = 0
                Dim nexty As Single = 2.0F
                For i = MinOverall To MaxOverall - 1


                    bi = New CPbAuswahl
                    'Ausgabe, Text aufbereiten
                    Dim s As String = ""
                    Dim iFldTxtidx As Integer
                    ' Field texts are looked up by index per value. The language index is the
                    ' project language plus one.
                    iFldTxtidx = b.iFeldtexte(i)
                    s = ModGlobal.GetFieldtext(iFldTxtidx, Projekt.AktuelleSprache + 1)

                    bi.Feldtext = s

                    If Not b.Symbole(i) Is Nothing Then
                        bi.Symbol = b.Symbole(i)
                    End If

                    bi.AlsSymbol = b.AlsSymbol

                    bi.Location = New Point(20, CInt(nexty))
                    ' Each item gets its own Font built from the switch font at the scaled size.
                    bi.Schriftart = New Font(b.HoleSchriftart.Name, fSchriftGroesse, FontStyle.Regular)
                    bi.Effects = b.Effects

                    bi.Size = New Size(ItemWidth, CInt(ItemHeight))
                    ' Items are stacked from y 2 with 4 pixels between them. With ItemHeight 16
                    ' they sit at 2, 22, 42 and so on.
                    nexty += ItemHeight + 4.0F

                    bi.HotKey = hk
                    hk += 1
                    bi.Vordergrund = b.Vordergrundfarben(i)
                    bi.Hintergrundfarbe = b.Hintergrundfarben(i)
                    bi.Wertigkeit = i

                    oFRMSchAusText.Controls.Add(bi)

                    AddHandler bi.Click, AddressOf oFRMSchAusText.b_Click 'addhandler to each contol 31.8.11

                Next i

                Dim hindex As Integer
                ' Here labels follow the item position, not the value. hindex is the last item's
                ' position, and label k is centred on row k-1 at (k-0.5) times the row pitch minus
                ' 8.
                hindex = (MaxOverall - MinOverall) - 1
                If hindex < 0 Then
                    oFRMSchAusText.Label1.Visible = False
                Else
                    oFRMSchAusText.Label1.Location = New Point(1, CInt(0.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 1 Then
                    oFRMSchAusText.Label2.Visible = False
                Else
                    oFRMSchAusText.Label2.Location = New Point(1, CInt(1.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 2 Then
                    oFRMSchAusText.Label3.Visible = False
                Else
                    oFRMSchAusText.Label3.Location = New Point(1, CInt(2.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 3 Then
                    oFRMSchAusText.Label4.Visible = False
                Else
                    oFRMSchAusText.Label4.Location = New Point(1, CInt(3.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 4 Then
                    oFRMSchAusText.Label5.Visible = False
                Else
                    oFRMSchAusText.Label5.Location = New Point(1, CInt(4.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 5 Then
                    oFRMSchAusText.Label6.Visible = False
                Else
                    oFRMSchAusText.Label6.Location = New Point(1, CInt(5.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 6 Then
                    oFRMSchAusText.Label7.Visible = False
                Else
                    oFRMSchAusText.Label7.Location = New Point(1, CInt(6.5 * (ItemHeight + 4.0F) - 8))
                End If
                If hindex < 7 Then
                    oFRMSchAusText.Label8.Visible = False
                Else
                    oFRMSchAusText.Label8.Location = New Point(1, CInt(7.5 * (ItemHeight + 4.0F) - 8))
                End If

                ' The height adds the non-client border to the last item's bottom edge plus 4. The
                ' width mirrors the 20-pixel left margin on the right.
                oFRMSchAusText.Height = (CType(bi, Control).Location.Y + (bi).Height + (oFRMSchAusText.Height) - ((oFRMSchAusText.ClientRectangle.Height))) + 4
                oFRMSchAusText.Width = 2 * CType(bi, Control).Location.X + (bi).Width

                Dim x_pos As Integer
                Dim y_pos As Integer
                ' The popup is anchored at the centre of the switch, using the desktop origin set
                ' above.
                x_pos = CInt(glb_DesktopX + b.Left + b.Width / 2)

                y_pos = CInt(glb_DesktopY + b.Top + b.Height / 2)

                Dim iEffectivWidth As Integer = CType(oFRMSchAusText, Control).Width
                Dim iEffectivHeight As Integer = CType(oFRMSchAusText, Control).Height

                Adjust_window_to_Screen(x_pos, y_pos, iEffectivWidth, iEffectivHeight)

                ' SetLocation places the popup at the anchor after Adjust_window_to_Screen has
                ' received the point and the popup size. It supersedes the position given to the
                ' constructor.
                oFRMSchAusText.SetLocation(x_pos, y_pos)

                Dim rc As DialogResult = oFRMSchAusText.ShowDialog()

                If rc = DialogResult.OK Then


                    ' This uses the same conversion from display value to raw value as the symbol
                    ' popup, including banker's rounding on the Decimal result.
                    Dim dblNewPvValue As Decimal = CDec(oFRMSchAusText.Wert)

                    Dim newPvValue As Short
                    If b.Faktor = 0 Then
                        newPvValue = CType(Math.Round(dblNewPvValue - CDec(b.Offset), 0), Short)
                    Else
                        newPvValue = CType(Math.Round((dblNewPvValue - CDec(b.Offset)) / b.Faktor, 0), Short)
                    End If

                    If bInternalArray Then
                        cScriptVdf.WriteArrayItem(b.PVADResse.GR, b.PVADResse.PV, b.ArrayItem, CInt(newPvValue))
                    Else
                        SchreibePV16(newPvValue, b.PVADResse, -1)
                    End If

                    Dim c As CSteuerelement = CType(sender, CSteuerelement)

                    SysLog(LogType.SwitchClick, "SWITCH CLICK", m_iBildIndex, c.Feldnummer, c.Feldname, akt_wert, CStr(newPvValue), "")

                End If

                oFRMSchAusText.Dispose()
                oFRMSchAusText = Nothing
            End If 'als Symbol


            'OldDestopX / y is assuming the screenresize is now part of the Form.
            'the following restores the old position after switch by immediate  screen resize.
            'The glb_Desktop position will might go out of reference since it is not 100% reconstrcuted,
            'further updates within the code may alter a new default position
            'it is not alterable but users moving on screen forms - see Textelement and Fixbildelement)
            glb_DesktopX = iOldDestopXAdj
            ' Restoring the saved origin keeps other elements' positioning on its previous basis
            ' once the popup has closed.
            glb_DesktopY = iOldDestopYAdj


        End If

        ' The 1-bit path and both popup paths reach this point, so the input is reported even when
        ' a popup was cancelled. The group lists again get the pre-click value.
        Call ModGlobal.EingabeErfolgt(b.Feldnummer)

        'wenn Gruppe aktiv, dann Wert in Liste speichern
        If ModGlobal.glb_GroupActiveMode Then
            If Not b.FieldgroupableBlocked Then
                SetGroupListValues(b, CDbl(akt_wert))
            End If
        End If

        If GLB_GroupFieldsSimple Then
            If Not b.FieldgroupableBlocked Then
                SetGroupRectList(b)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs the action configured on a key-transfer button: built-in windows for %1 to %5, or
    ''' keystrokes sent to an application.
    ''' </summary>
    Sub Tastentransfer_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim win As IntPtr = New IntPtr(0)
        Dim b As cTastenTransfer = ((CType(sender, cTastenTransfer)))
        MyBase.OnClick(e) 'raise the event for those who are connected to it
        'Eingabefeld ja/nein
        If Not b.Eingabefeld Then Exit Sub

        If b.NameDerAnwendung.Length = 0 Then
            ' With no target application name, the handle of this form is used as the keystroke
            ' target. Otherwise the handle stays zero and only the name is passed.
            win = ModAPIWrapper.GetHwnd(Me)
        End If


        ' The code is trimmed before matching, so " %1 " selects the version window as well.
        Select Case b.TastenCodes.Trim()
            Case "%1"
                Dim frm As New frmVerInfo
                frm.Show()

            Case "%2"
                Dim frm As New frmOnlineStatus
                frm.Show()

            Case "%3"
                fr.OnBenutzerClick()

            ' %4 has no action here but still reaches the input report below.
            Case "%4" ' Quit

            Case "%5" ' Show Meldungsliste

                ' The global flag allows only one message list window. Later clicks bring the
                ' existing one to the front instead of creating another.
                If Not glbMeldeListeFensterOffen Then
                    glbMeldeListeFensterOffen = True
                    Dim frmML = New frmMeldungsliste()
                    glbfrmMeldungsliste = frmML
                    frmML.Show()
                Else
                    ' Any exception from the stored form reference, such as an already disposed
                    ' window, is swallowed and the click continues.
                    Try
                        'Pointer noch gültig ?
                        If (Not glbfrmMeldungsliste Is Nothing) Then
                            glbfrmMeldungsliste.BringToFront()
                            glbfrmMeldungsliste.Show()
                        End If
                    Catch
                    End Try
                End If

            Case Else  'Pocket PC Token

                ' Any other code is sent as keystrokes, with the trimmed application name and code
                ' passed to the API wrapper.
                ModAPIWrapper.Sendkeys(win, b.NameDerAnwendung.Trim(), b.TastenCodes.Trim())

        End Select

        ' Every code, including %4, ends by reporting the button's field as an input.
        ModGlobal.EingabeErfolgt(b.Feldnummer)
    End Sub


End Class
