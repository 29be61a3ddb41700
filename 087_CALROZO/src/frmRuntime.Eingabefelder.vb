' Collects values typed into numeric fields, handles the application-end control and builds that
' control from its stored description. Dezimal_Click fills the shared stfrmNumerisch state with
' the field's value and its limits, then shows frmNumerisch. It converts the result back to the
' raw scale, checks it against the allowed change and clamps it. Finally it writes it to the
' process variable with a writer chosen by the field's Darstellung and bit width.
' AppEndeHinzufügen creates CAppEnde controls and wires them to AppEnde_Click, which sets the
' shutdown, restart and end flags.
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports FirebirdSql.Data.FirebirdClient

Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Object
Imports Microsoft.WindowsCE.Forms


Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Imports Dart.Snmp
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports System.Data

Partial Public Class frmRuntime
	Inherits Form

    ''' <summary>
    ''' Time the last confirmation box in AppEnde_Click was closed; it starts as the default
    ''' DateTime, so the first click is never blocked by the one-second check.
    ''' </summary>
    Private go As DateTime

#Region " Eingabefelder "

    ''' <summary>
    ''' Runs when a numeric field is clicked. It keeps KeyStateTimer off while the dialogs are open
    ''' and turns it back on at every normal exit.
    ''' </summary>
    Public Sub Dezimal_Click(ByVal sender As Object, ByVal e As EventArgs)
        If MouseUnsichtbar Then ShowCursor(False)
        Dim AskError As DialogResult
        Dim EingabeWert As String
        Dim cDez As CDezimal = CType(sender, CDezimal)


        ' In group edit mode a click only toggles the field's selection and repaints it; no value
        ' input happens. A field with FieldgroupableBlocked is set back to not selected straight
        ' away.
        If glb_GroupEditMode Then
            cDez.GroupMode_Choosen = Not cDez.GroupMode_Choosen
            If cDez.GroupMode_Choosen = True Then
                If cDez.FieldgroupableBlocked = True Then cDez.GroupMode_Choosen = False
            End If
            cDez.Invalidate()

            Return
        End If

        KeyStateTimer.Enabled = False
        Dim iValue As String
        ' The value before editing is captured here, because SetGroupListValues at the end needs
        ' the old value and not the one just entered.
        iValue = cDez.m_Wert.ToString
        If cDez.Eingabefeld = True Then

            ' aktuelle Eingabe feld setzen
            Me.AktuellesEingabeFeld = cDez.Feldnummer

            ' With password management on, a field whose Passwort is above zero needs the matching
            ' permission; without it the click is dropped and the timer restarted.
            If cDez.Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
                If Not BerechtigungVorhanden(cDez.Passwort) Then
                    KeyStateTimer.Enabled = True
                    Exit Sub
                End If

            End If
            stfrmNumerisch.value = cDez.Wert
            stfrmNumerisch.sValue = cDez.Anzeige
            stfrmNumerisch.Komma = cDez.Nachkommastellen
            ' Both limit texts are cleared so that the check after rounding fills them from the
            ' numbers, unless a floating point case below sets fixed text.
            stfrmNumerisch.sMinWert = ""
            stfrmNumerisch.sMaxWert = ""
            ' A lower limit comes from MinAdresse when that address has a bit count. For floating
            ' point display the raw Int64 read is converted to 16-bit or Single, depending on the
            ' limit address width.
            If cDez.MinAdresse.BitAnzahl > 0 Then

                If cDez.Darstellung = 1 Then
                    If cDez.MinAdresse.BitAnzahl <= 16 Then
                        stfrmNumerisch.MinWert = Int64ToInt16(LesePVA(cDez.MinAdresse))
                    Else
                        stfrmNumerisch.MinWert = Int64ToSingle(LesePVA(cDez.MinAdresse))
                    End If
                Else
                    stfrmNumerisch.MinWert = LesePVA(cDez.MinAdresse)
                End If
            Else
                ' Without a limit address, the limit comes from the display type and the field
                ' width: 0 signed, 1 floating point, 2 unsigned. Widths other than 16, 32 or 64
                ' fall back to 0 for the minimum, and to 2^n-1 for the maximum, so 8 bits gives
                ' 0..255.
                Select Case cDez.Darstellung
                    Case 0
                        If cDez.PVADResse.BitAnzahl = 64 Then stfrmNumerisch.MinWert = Int64.MinValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 32 Then stfrmNumerisch.MinWert = Int32.MinValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 16 Then stfrmNumerisch.MinWert = Int16.MinValue : Exit Select
                        stfrmNumerisch.MinWert = 0
                    Case 1
                        If cDez.PVADResse.BitAnzahl = 64 Then
                            stfrmNumerisch.MinWert = Double.MinValue
                            ' The text shown for the floating point minimum is the same for 64 and
                            ' 32 bits, while the numeric limit differs.
                            stfrmNumerisch.sMinWert = "-3.4028E+38"
                        Else
                            stfrmNumerisch.MinWert = Single.MinValue
                            stfrmNumerisch.sMinWert = "-3.4028E+38"
                        End If
                    Case 2
                        If cDez.PVADResse.BitAnzahl = 64 Then stfrmNumerisch.MinWert = UInt64.MinValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 32 Then stfrmNumerisch.MinWert = UInt32.MinValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 16 Then stfrmNumerisch.MinWert = UInt16.MinValue : Exit Select
                        stfrmNumerisch.MinWert = 0
                End Select
            End If
            ' Limits are scaled by Faktor into display units. An overflow in the multiplication is
            ' swallowed, and the limit then keeps its unscaled value.
            If cDez.NebenAdressenBerechnung Then
                If cDez.Faktor <> 1 Then
                    Try
                        stfrmNumerisch.MinWert = stfrmNumerisch.MinWert * cDez.Faktor
                    Catch ex As Exception

                    End Try
                End If
            End If

            If cDez.MaxAdresse.BitAnzahl > 0 Then
                If cDez.Darstellung = 1 Then
                    If cDez.MaxAdresse.BitAnzahl <= 16 Then
                        stfrmNumerisch.MaxWert = Int64ToInt16(LesePVA(cDez.MaxAdresse))
                    Else
                        stfrmNumerisch.MaxWert = Int64ToSingle(LesePVA(cDez.MaxAdresse))
                    End If
                Else
                    stfrmNumerisch.MaxWert = LesePVA(cDez.MaxAdresse)
                End If
            Else
                Select Case cDez.Darstellung
                    Case 0
                        If cDez.PVADResse.BitAnzahl = 64 Then stfrmNumerisch.MaxWert = Int64.MaxValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 32 Then stfrmNumerisch.MaxWert = Int32.MaxValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 16 Then stfrmNumerisch.MaxWert = Int16.MaxValue : Exit Select
                        stfrmNumerisch.MaxWert = Math.Pow(2, cDez.PVADResse.BitAnzahl) - 1

                    Case 1

                        If cDez.PVADResse.BitAnzahl = 64 Then
                            stfrmNumerisch.MaxWert = Double.MaxValue
                            stfrmNumerisch.sMaxWert = "3.4028E+38"
                        Else
                            stfrmNumerisch.MaxWert = Single.MaxValue
                            stfrmNumerisch.sMaxWert = "3.4028E+38"
                        End If


                    Case 2
                        If cDez.PVADResse.BitAnzahl = 64 Then stfrmNumerisch.MaxWert = UInt64.MaxValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 32 Then stfrmNumerisch.MaxWert = UInt32.MaxValue : Exit Select
                        If cDez.PVADResse.BitAnzahl = 16 Then stfrmNumerisch.MaxWert = UInt16.MaxValue : Exit Select
                        stfrmNumerisch.MaxWert = Math.Pow(2, cDez.PVADResse.BitAnzahl) - 1
                End Select

            End If
            If cDez.NebenAdressenBerechnung Then
                If cDez.Faktor <> 1 Then
                    Try
                        stfrmNumerisch.MaxWert = stfrmNumerisch.MaxWert * cDez.Faktor
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Limits are rounded to the field's decimal places, so with 2 places a scaled minimum
            ' of 1.2345 becomes 1.23.
            If cDez.Nachkommastellen > 0 Then
                stfrmNumerisch.MinWert = Math.Round(stfrmNumerisch.MinWert, cDez.Nachkommastellen)
                stfrmNumerisch.MaxWert = Math.Round(stfrmNumerisch.MaxWert, cDez.Nachkommastellen)
            End If

            If stfrmNumerisch.sMinWert.Length = 0 Then stfrmNumerisch.sMinWert = stfrmNumerisch.MinWert.ToString
            If stfrmNumerisch.sMaxWert.Length = 0 Then stfrmNumerisch.sMaxWert = stfrmNumerisch.MaxWert.ToString

            Dim sneu As String
            sneu = stfrmNumerisch.sValue

            ' The field's bounds are passed to frmNumerisch, and the global desktop origin is set
            ' to this form's position while the dialog is open. The old origin is restored on both
            ' the cancel and the OK path.
            Dim Ort As Rectangle
            Ort.X = cDez.Left
            Ort.Y = cDez.Top
            Ort.Width = cDez.Width
            Ort.Height = cDez.Height


            Dim StartPosX As Integer
            Dim StartPosY As Integer

            StartPosX = glb_DesktopX
            StartPosY = glb_DesktopY

            glb_DesktopX = Me.Left
            glb_DesktopY = Me.Top
            Dim crect As Rectangle = New Rectangle(-1, -1, 0, 0)

            Dim fNumerisch As frmNumerisch = New frmNumerisch(Ort, crect)
            Dim eingabe As Integer = fNumerisch.ShowDialog
            ' Cancel returns before the group-list updates at the end of the method, so a
            ' cancelled edit leaves the group values unchanged.
            If eingabe <> DialogResult.OK Then
                fNumerisch.Dispose()
                fNumerisch = Nothing
                glb_DesktopX = StartPosX
                glb_DesktopY = StartPosY
                KeyStateTimer.Enabled = True
                Exit Sub
            End If
            fNumerisch.Dispose()
            fNumerisch = Nothing

            glb_DesktopX = StartPosX
            glb_DesktopY = StartPosY


            ' An empty result writes nothing, but control still falls through to the group updates
            ' below.
            If stfrmNumerisch.sValue <> "" Then
                Dim ctlCheck As CSteuerelement = CType(sender, CSteuerelement)
                ' The log entry holds the display text from before the dialog (sneu) and the newly
                ' entered text.
                SysLog(2, "DECIMAL INPUT", m_iBildIndex, ctlCheck.Feldnummer, ctlCheck.Feldname, sneu, stfrmNumerisch.sValue, "")
                Dim iKanal As Integer
                Dim iLevel As Short
                Dim iTmp As Decimal
                ' Kopplung of the variable definition gives a channel number; channel numbers
                ' start at 1, so row iKanal-1 of Projekt.Kanal is read.
                iKanal = VDF(cDez.PVADResse.GR, cDez.PVADResse.PV).Kopplung
                If iKanal > 0 Then
                    iLevel = Projekt.Kanal(iKanal - 1, 0)
                End If

                EingabeErfolgt(cDez.Feldnummer)
                ' The text is first parsed through Double. For 64-bit integer fields it is parsed
                ' again as Decimal, because a Double cannot hold every 64-bit integer exactly;
                ' 9007199254740993 is one that would be lost.
                iTmp = ConvertString2Double(stfrmNumerisch.sValue.Trim)
                If cDez.PVADResse.BitAnzahl = 64 AndAlso cDez.Darstellung <> 1 Then
                    iTmp = ConvertString2Decimal(stfrmNumerisch.sValue.Trim)
                End If

                ' Converts from display units back to the raw value: raw = (input - Offset) /
                ' Faktor. With Offset 10, Faktor 2 and input 50, the raw value is 20. Faktor 0 or
                ' 1 skips the division.
                iTmp = iTmp - cDez.Offset

                If Not (cDez.Faktor = 0) And Not (cDez.Faktor = 1) Then
                    iTmp = iTmp / cDez.Faktor
                End If
                Dim bAsDouble As Boolean
                bAsDouble = False
                Dim varTyp As Byte
                ' VariablenTyp 8 sets bAsDouble, which sends the writes through cScriptVdf
                ' array-item calls at cDez.ArrayItem instead of the SchreibePV routines.
                varTyp = VDF(cDez.PVADResse.GR, cDez.PVADResse.PV).VariablenTyp
                If varTyp = 8 Then
                    bAsDouble = True
                End If

                ' Floating point fields of 32 bits or more. Other displays, and floating point
                ' fields narrower than 32 bits, take the Else branch further down.
                If cDez.Darstellung = 1 And cDez.PVADResse.BitAnzahl >= 32 Then
                    If Not bAsDouble Then

                        If cDez.Funktion = 1 Then
                            ' Limits the change relative to the current value. With Wert 100,
                            ' MaxGW 5 and MinGW 5, an entry of 106 or 94 opens frmMaxÄnd, and the
                            ' write goes ahead only if that dialog returns 1.
                            If CType(iTmp, Single) > cDez.Wert + CType(cDez.MaxGW, Single) Or CType(iTmp, Single) < cDez.Wert - CType(cDez.MinGW, Single) Then
                                Dim MeldungMaxÄnd As New frmMaxÄnd(iTmp)
                                Dim LangeWahl As Integer
                                LangeWahl = MeldungMaxÄnd.ShowDialog
                                MeldungMaxÄnd.Dispose()
                                If LangeWahl <> 1 Then KeyStateTimer.Enabled = True : Exit Sub
                            End If
                        End If

                        If cDez.PVADResse.BitAnzahl <= 32 Then
                            SchreibePVReal(iTmp, cDez.PVADResse)
                        Else
                            SchreibePV64Double(iTmp, cDez.PVADResse)

                        End If
                    Else
                        Select Case cDez.Darstellung
                            Case 0, 2
                                cScriptVdf.WriteArrayItemDint(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, iTmp)
                                Exit Select
                            Case 1
                                ' Only 32- and 64-bit widths lead to a write here.
                                Select Case cDez.PVADResse.BitAnzahl
                                    Case 32
                                        cScriptVdf.WriteArrayItemReal(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, iTmp)
                                    Case 64
                                        cScriptVdf.WriteArrayItemDouble(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, iTmp)
                                End Select
                                Exit Select
                        End Select
                    End If
                Else

                    If cDez.Funktion = 1 Then

                        ' Same change check as above. When Faktor applies, both limits and the raw
                        ' value are multiplied back by Faktor before they are compared with Wert.
                        Dim MaxGrenzwert As Decimal
                        Dim MinGrenzwert As Decimal
                        Dim bilstExist As DialogResult

                        MaxGrenzwert = cDez.MaxGW
                        MinGrenzwert = cDez.MinGW
                        Dim iWertVorbereitung As Decimal
                        iWertVorbereitung = iTmp


                        If cDez.NebenAdressenBerechnung Then
                            If cDez.Faktor <> 1 Then
                                MaxGrenzwert = MaxGrenzwert * cDez.Faktor
                                MinGrenzwert = MinGrenzwert * cDez.Faktor
                                iWertVorbereitung = iWertVorbereitung * cDez.Faktor
                            End If
                        End If
                        If CType(iWertVorbereitung, Single) > cDez.Wert + CType(MaxGrenzwert, Single) Or CType(iWertVorbereitung, Single) < cDez.Wert - CType(MinGrenzwert, Single) Then
                            Dim MeldungMaxÄnd As New frmMaxÄnd(iWertVorbereitung)
                            bilstExist = MeldungMaxÄnd.ShowDialog
                            MeldungMaxÄnd.Dispose()
                            If bilstExist <> DialogResult.OK Then
                                KeyStateTimer.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If
                    If bAsDouble Then
                        If cDez.PVADResse.BitAnzahl <= 16 Then cScriptVdf.WriteArrayItem(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, iTmp)

                        If cDez.PVADResse.BitAnzahl = 32 Then cScriptVdf.WriteArrayItemDint(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, iTmp)


                        If cDez.PVADResse.BitAnzahl = 64 Then
                            ' A 64-bit value is stored as four consecutive 16-bit array items. The
                            ' eight bytes come from the Double for floating point display and from
                            ' the Int64 otherwise, in BitConverter byte order. S1 is bytes 0-1 at
                            ' ArrayItem and S4 is bytes 6-7 at ArrayItem+3.
                            Dim iBytes(7) As Byte 'de 64 Bit Double Wert
                            Dim S1 As Int16, S2 As Int16, S3 As Int16, S4 As Int16

                            If cDez.Darstellung = 1 Then iBytes = BitConverter.GetBytes(CType(iTmp, Double)) Else iBytes = BitConverter.GetBytes(CType(iTmp, Int64))

                            S1 = BitConverter.ToInt16(iBytes, 0)
                            S2 = BitConverter.ToInt16(iBytes, 2)
                            S3 = BitConverter.ToInt16(iBytes, 4)
                            S4 = BitConverter.ToInt16(iBytes, 6)

                            cScriptVdf.WriteArrayItem(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem, S1)
                            cScriptVdf.WriteArrayItem(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem + 1, S2)
                            cScriptVdf.WriteArrayItem(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem + 2, S3)
                            cScriptVdf.WriteArrayItem(cDez.PVADResse.GR, cDez.PVADResse.PV, cDez.ArrayItem + 3, S4)

                        End If

                        ' This branch runs its own group updates and returns, so the shared tail
                        ' of the method does not run a second time.
                        If glb_GroupActiveMode AndAlso Not cDez.FieldgroupableBlocked Then
                            SetGroupListValues(cDez, CType(iValue, Double))
                        End If
                        If GLB_GroupFieldsSimple AndAlso Not cDez.FieldgroupableBlocked Then
                            SetGroupRectList(cDez)
                        End If
                        KeyStateTimer.Enabled = True
                        Exit Sub
                    End If

                    If cDez.PVADResse.BitAnzahl = 64 Then

                        Select Case cDez.Darstellung
                            Case 0
                                ' Values are clamped to the target type's range before the
                                ' conversion, because CType would otherwise throw on overflow. The
                                ' Decimal-to-integer conversion rounds to the nearest even number,
                                ' so 2.5 becomes 2.
                                If iTmp > 9223372036854775807D Then
                                    iTmp = 9223372036854775807D
                                ElseIf iTmp < -9223372036854775808D Then
                                    iTmp = -9223372036854775808D
                                End If

                                SchreibePV64(CType(iTmp, Int64), cDez.PVADResse)
                                Exit Select
                            Case 1
                                SchreibePV64Double(CType(iTmp, Double), cDez.PVADResse)
                                Exit Select
                            Case 2
                                ' Unsigned 64-bit values are clamped to 0..UInt64.MaxValue, and
                                ' their bits are reused as an Int64 for SchreibePV64;
                                ' 18446744073709551615 is written as -1.
                                If iTmp > 18446744073709551615D Then
                                    iTmp = 18446744073709551615D
                                End If
                                If iTmp < 0 Then
                                    iTmp = 0
                                End If

                                SchreibePV64(BitConverter.ToInt64(BitConverter.GetBytes(CType(iTmp, UInt64)), 0), cDez.PVADResse)

                                Exit Select
                        End Select
                    ElseIf cDez.PVADResse.BitAnzahl > 16 Then

                        Select Case cDez.Darstellung
                            Case 0
                                If iTmp > 2147483647 Then
                                    iTmp = 2147483647
                                ElseIf iTmp < -2147483648 Then
                                    iTmp = -2147483648
                                End If

                                SchreibePV32I(CType(iTmp, Int32), cDez.PVADResse)
                                Exit Select
                            Case 2
                                If iTmp > 4294967295 Then
                                    iTmp = 4294967295
                                End If
                                If iTmp < 0 Then
                                    iTmp = 0
                                End If

                                SchreibePV32I(UInt32ToInt32(CType(iTmp, UInt32)), cDez.PVADResse)

                                Exit Select
                        End Select
                    Else

                        ' Widths of 16 bits or less are clamped to the Int16 range, or for
                        ' unsigned to 0..65535 and then mapped through UInt16ToInt16.
                        Select Case cDez.Darstellung
                            Case 0
                                If iTmp > 32767 Then
                                    iTmp = 32767
                                ElseIf iTmp < -32768 Then
                                    iTmp = -32768
                                End If
                                SchreibePV16(CType(iTmp, Int16), cDez.PVADResse, -1)
                                Exit Select
                            Case 2
                                If iTmp > 65535 Then
                                    iTmp = 65535
                                End If
                                If iTmp < 0 Then
                                    iTmp = 0
                                End If

                                SchreibePV16(UInt16ToInt16(CType(iTmp, UInt16)), cDez.PVADResse, -1)

                                Exit Select
                            Case 1
                        End Select
                    End If
                End If
            End If

        End If
        ' Shared tail. The old value captured before editing is passed to the group list, and the
        ' group rectangles are refreshed unless the field is blocked from grouping.
        If glb_GroupActiveMode AndAlso Not cDez.FieldgroupableBlocked Then
            SetGroupListValues(cDez, CType(iValue, Double))
        End If
        If GLB_GroupFieldsSimple AndAlso Not cDez.FieldgroupableBlocked Then
            SetGroupRectList(cDez)
        End If

        KeyStateTimer.Enabled = True
    End Sub

#End Region

    ''' <summary>
    ''' Click handler of the application-end control. It sets ShutDownFlag, RestartFlag or
    ''' NewCommandline according to Neustart, and then sets BeendenFlag.
    ''' </summary>
    Public Sub AppEnde_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim iNeustart As Integer
        Dim Antwort As MsgBoxResult

        If CType(sender, CSteuerelement).Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
            If Not BerechtigungVorhanden(CType(sender, CSteuerelement).Passwort) Then
                Exit Sub
            End If
        End If

        ' Acts only when this form instance is the one held in fr; clicks on any other instance
        ' are ignored.
        If Me IsNot fr Then Exit Sub

        Dim ctlCheck As CSteuerelement = CType(sender, CSteuerelement)
        SysLog(2, "APP_END_CLICK", m_iBildIndex, ctlCheck.Feldnummer, ctlCheck.Feldname, "", "", "")

        ' Ignores clicks within one second after a confirmation box closed, so a click that lands
        ' as a box is dismissed does not start a second end request.
        If (Now - go).TotalSeconds < 1 Then Exit Sub

        iNeustart = CType(sender, CAppEnde).Neustart
        Select Case iNeustart
            Case 0
            Case 1
                ShutDownFlag = True
            ' Answering No here still sets BeendenFlag, but with ShutDownFlag false. Only case 3/5
            ' returns without ending when the answer is No.
            Case 2
                Antwort = MsgBox("SHUTDOWN SYSTEM ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "")
                go = Now
                If Antwort = MsgBoxResult.Yes Then
                    ShutDownFlag = True
                Else
                    ShutDownFlag = False
                End If
            Case 3, 5
                Antwort = MsgBox("EXIT ?" & vbCrLf & vbCrLf & Projekt.Info_Bezeichnung.Trim, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "CALLARO")
                go = Now
                If Antwort <> MsgBoxResult.Yes Then Exit Sub
                If iNeustart = 5 Then ShutDownFlag = True
            Case 4
                ' The current command line is kept in NewCommandline before RestartFlag is set.
                NewCommandline = GetCommandLineApi().Trim
                RestartFlag = True
            Case Else
                Exit Sub
        End Select

        ' The taskbar is switched back on before ending when the project locks the Windows menu.
        If Projekt.WinMenüSperren <> 0 Then TaskleisteAn()
        BeendenFlag = True
    End Sub

    ''' <summary>
    ''' Builds a CAppEnde from the stored control description. With Protokollfeld True the control
    ''' is only returned: it is not added to Controls and gets no click handler. Any exception
    ''' returns an empty new Control.
    ''' </summary>
    Public Function AppEndeHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim cCheck As CAppEnde
        Dim iRed As Integer, iGrn As Integer, iBlu As Integer
        Dim PV As PVADR
        Dim MerkString As String
        Dim StaticTextDwdg As Integer
        Dim StaticText As Integer
        Dim AnwenderTextFile As String
        Dim j As Integer
        Dim iTextVote As Integer

        Try
            cCheck = New CAppEnde
            cCheck.Visible = False
            ' InfoText is a 16-bit number with TextPara(5) as the high byte and TextPara(4) as the
            ' low byte; for 1 and 2 it is 1*256+2 = 258.
            cCheck.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
            If Not ctl.FieldFontEx Is Nothing Then
                If ctl.FieldFontEx.Length > 0 Then
                    ReDim cCheck.FieldFontEx(ctl.FieldFontEx.Length)
                    cCheck.FieldFontEx = ctl.FieldFontEx
                End If
            End If

            cCheck.Feldnummer = ctl.FeldNum
            cCheck.Feldname = ctl.FeldNam.Trim
            cCheck.LayerNR = ctl.LayerNR
            cCheck.Effects = ctl.Effect
            ' Position1 and Position2 give the location, and Position3 and Position4 give the
            ' size.
            cCheck.Location = New Point(CType(ctl.Position1, Int32), CType(ctl.Position2, Int32))
            cCheck.Size = New Size(CType(ctl.Position3, Int32), CType(ctl.Position4, Int32))


            cCheck.Passwort = ctl.Passwort


            ' Bit &H80 of TextPara(0) chooses symbol display (see below); only without it is
            ' TextPara(3) used as the text angle. Bit &H40 makes the control transparent and sets
            ' the form-wide hasTransparentControls flag.
            If (ctl.TextPara(0) And &H80) = 0 Then
                cCheck.TextWinkel = ctl.TextPara(3)
            End If
            If (ctl.TextPara(0) And &H40) Then
                cCheck.Transparent = True
                hasTransparentControls = True
            End If
            cCheck.Neustart = ctl.Nachkomma    '0=LogOut, 1=Neustart, 2=ShutDown, 3=Beenden, 4=Restart mit Neuem Project

            '	Adresse interpretieren und Adresse setzen
            PV = New PVADR
            PV.GR = ctl.Adresse1
            PV.PV = ctl.Adresse2
            PV.Offset = ctl.Adresse3
            PV.BitAnzahl = ctl.Adresse4

            PV.BitAnzahl = ctl.Adresse4
            cCheck.PVADResse = PV

            '	1. Hintergrundfarbe
            iRed = ctl.Farbwahl(0)
            ' Each Farbwahl entry is split into its red, green and blue parts by the Red, Green
            ' and Blue helpers. Index 0 and 2 also become the starting BackColor and ForeColor.
            cCheck.Hintergrundfarben(0) = Color.FromArgb(Red(iRed), Green(iRed), Blue(iRed))
            cCheck.BackColor = cCheck.Hintergrundfarben(0)

            '	2. Hintergrundfarbe
            iRed = ctl.Farbwahl(1)
            cCheck.Hintergrundfarben(1) = Color.FromArgb(Red(iRed), Green(iRed), Blue(iRed))
            '	1. Vordergrundfarbe
            iRed = ctl.Farbwahl(2)
            cCheck.Vordergrundfarben(0) = Color.FromArgb(Red(iRed), Green(iRed), Blue(iRed))
            cCheck.ForeColor = cCheck.Vordergrundfarben(0)

            ' 2. Vordergrundfarbe
            iRed = ctl.Farbwahl(3)
            cCheck.Vordergrundfarben(1) = Color.FromArgb(Red(iRed), Green(iRed), Blue(iRed))

            cCheck.Darstellung_3D = (ctl.D3Darst <> 0)

            cCheck.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            cCheck.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

            '	Textparameter interpretieren und setzen
            cCheck.Textparameter(0) = ctl.TextPara(0)
            cCheck.Textparameter(1) = ctl.TextPara(1)
            cCheck.Textparameter(2) = ctl.TextPara(2)

            '	Textverweis interpretieren und setzen
            If (cCheck.Textparameter(0) And &H80) Then
                cCheck.AlsSymbol = True

                Dim merkInteger As Integer
                Dim merkWinkel As Integer
                merkInteger = ctl.Winkel
                merkString = ""
                ' Winkel 1, 2 or 3 adds the suffix _90, _180 or _270 to the symbol file name; any
                ' other value adds no suffix.
                Select Case merkInteger
                    Case 1
                        merkstring = "_90"
                    Case 2
                        merkstring = "_180"
                    Case 3
                        merkstring = "_270"
                End Select
                For i As Integer = 0 To 1
                    If ctl.TextVote(i) <> -1 Then
                        ' Each TextVote splits into a folder (the hundreds) and a file number (the
                        ' remainder). With 1203 and Winkel 1 the path is VISSYMBO/12/03_90.png
                        ' under the project folder; -1 leaves that symbol unset.
                        merkinteger = ctl.TextVote(i) Mod 100
                        merkWinkel = ctl.TextVote(i) \ 100
                        Dim Dateiname As String = ""
                        Dateiname = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & merkWinkel.ToString("D2") & IO.Path.DirectorySeparatorChar & merkinteger.ToString("D2") & merkstring & ".png"
                        cCheck.Symbole(i) = GetSymbolFromCache(Dateiname)
                    End If

                Next
            Else
                cCheck.AlsSymbol = False
                cCheck.Ausrichtung = 1
                For I As Integer = 0 To 1
                    StaticText = ctl.TextVote(I)
                    ' In text mode only positive TextVote values are stored as field texts; zero
                    ' or negative leaves the entry as it was.
                    If StaticText > 0 Then cCheck.iFeldtexte(I) = StaticText
                Next
            End If
            '	Bediensprache setzen
            cCheck.Sprache = Projekt.AktuelleSprache
            cCheck.Rounded = ctl.Rounded
            '   Eingabefeld
            cCheck.Eingabefeld = True

            If Not Protokollfeld Then
                ' When pre-drawing is on and the control's layer is active, the background image
                ' is painted into the control before it is added.
                If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                    cCheck.PaintParent(m_Hintergrundbild)
                End If

                Controls.Add(cCheck)
                AddHandler cCheck.Click, New EventHandler(AddressOf AppEnde_Click)

            End If
            Return cCheck
        Catch ex As Exception
            Return New Control
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the 16-bit value at offset 32 + Faktor*316 is 23 and one of the
    ''' values at 312 + Faktor*316 or 314 + Faktor*316 is zero. With Faktor 1 the offsets are 348,
    ''' 628 and 630. Any exception while reading gives False.
    ''' </summary>
    Private Function BildMinimieren(ByVal ms As IO.MemoryStream, Faktor As Integer) As Boolean
        Try
            Dim typ As Integer
            Dim b As Integer
            Dim h As Integer
            typ = Int16Lesen(ms, 32 + (Faktor * 316))
            If typ <> 23 Then
                Return False
            End If
            b = Int16Lesen(ms, 312 + (Faktor * 316))
            h = Int16Lesen(ms, 314 + (Faktor * 316))

            If b = 0 Or h = 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False

        End Try

    End Function

End Class
