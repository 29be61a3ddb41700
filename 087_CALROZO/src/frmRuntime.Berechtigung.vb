' Lets the operator edit an analog bar field on the runtime screen and checks user permissions for
' such edits. A click opens a numeric keypad dialog. The dialog is preloaded through the shared
' stfrmNumerisch state with the current process value, its limits and the number of decimal
' places. The entered value is converted back through Offset and Faktor and written to the
' variable, either as an array element or as a plain process value. Password-protected fields
' first call BerechtigungVorhanden, which runs a login dialog, checks the user and the permission,
' and logs the outcome through SysLog. A static flag blocks re-entry while a login is running, and
' BerechtigungVorhandenOhneDialog gives a check without any dialog.
Imports System.Windows.Forms

Imports VB = Microsoft.VisualBasic


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In group edit mode a click only toggles the field's group selection. Otherwise the keypad
    ''' opens only for an input field whose Grip is 0.
    ''' </summary>
    Public Sub Analog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '##########################################################
        '#
        '# Name                :   ANALOG_CLICK
        '# Parameter
        '# Eingabe             :   sender = Analogbalken
        '# Ausgabe             :   nichts
        '# Beschreibung        :   Eingabe eines Analogwertes über numerische Tastatur
        '#
        '####################################################################

        Dim Frm As frmNumerisch
        Dim wert As Double
        Dim pvWert As Double
        Dim iDesktopX As Integer
        Dim iDesktopY As Integer


        ' The sender is converted implicitly, so a sender of another type raises an
        ' InvalidCastException here. Later lines also treat it as CSteuerelement.
        Dim analog As CAnalogbalken = sender

        ' A field marked FieldgroupableBlocked is switched straight back to unselected, so it can
        ' never stay in the group. Invalidate repaints the new selection state.
        If analog.Eingabefeld = True AndAlso glb_GroupEditMode Then
            analog.GroupMode_Choosen = Not analog.GroupMode_Choosen

            If analog.GroupMode_Choosen AndAlso analog.FieldgroupableBlocked Then
                analog.GroupMode_Choosen = False
            End If

            analog.Invalidate()
            Exit Sub
        End If

        If analog.Eingabefeld And analog.Grip = 0 Then

            AktuellesEingabeFeld = analog.Feldnummer

            ' The permission check runs only when the field carries a password level above 0 and
            ' project password management is 1. A refusal exits before the desktop globals are
            ' touched, so there is nothing to restore.
            If CType(sender, CSteuerelement).Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
                If Not BerechtigungVorhanden(CType(sender, CSteuerelement).Passwort) Then Exit Sub
            End If

            Dim newRect As Rectangle
            newRect.X = analog.Left
            newRect.Y = analog.Top
            newRect.Width = analog.Width
            newRect.Height = analog.Height

            ' Saves the global desktop origin and replaces it with this form's position while the
            ' keypad is open. The saved values are written back at the end of the handler.
            iDesktopX = glb_DesktopX
            iDesktopY = glb_DesktopY

            glb_DesktopX = Left
            glb_DesktopY = Top

            Dim newRect2 As New Rectangle(-1, -1, 0, 0)

            Frm = New frmNumerisch(newRect, newRect2)

            pvWert = analog.m_PVWert

            ' The keypad dialog exchanges its values through stfrmNumerisch, so value, limits and
            ' Komma must all be set before ShowDialog.
            stfrmNumerisch.value = pvWert
            stfrmNumerisch.sValue = stfrmNumerisch.value.ToString()

            ' Variable type 5 is shown with 2 decimals; for example, 12.3456 is preset as "12.35".
            If VDF(analog.PVADResse.GR, analog.PVADResse.PV).VariablenTyp = 5 Then
                stfrmNumerisch.Komma = 2
                stfrmNumerisch.sValue = Math.Round(pvWert, 2).ToString
            End If

            'Minimalwert holen

            If analog.MinAdresse.BitAnzahl > 0 Then
                ' With a configured min address (BitAnzahl > 0) the bar's own minimum is used.
                ' Otherwise the type range applies: 32 bits with Darstellung 1 uses the Single
                ' range, other 32-bit values use the Integer range, and every other width uses
                ' -32768.
                stfrmNumerisch.MinWert = analog.m_MinWert
                If analog.Darstellung = 1 Then
                    stfrmNumerisch.sMinWert = Math.Round(stfrmNumerisch.MinWert, 2).ToString
                Else
                    stfrmNumerisch.sMinWert = stfrmNumerisch.MinWert.ToString
                End If

            Else
                If analog.PVADResse.BitAnzahl = 32 Then
                    If analog.Darstellung = 1 Then
                        stfrmNumerisch.MinWert = Single.MinValue
                        stfrmNumerisch.sMinWert = Single.MinValue.ToString
                    Else
                        stfrmNumerisch.MinWert = Integer.MinValue
                        stfrmNumerisch.sMinWert = Integer.MinValue.ToString
                    End If

                Else
                    stfrmNumerisch.MinWert = Int16.MinValue
                    stfrmNumerisch.sMinWert = Int16.MinValue.ToString
                End If

            End If

            ' The maximum follows the same rules as the minimum; for example, a 16-bit value
            ' without a max address is capped at 32767.
            If analog.MaxAdresse.BitAnzahl > 0 Then
                stfrmNumerisch.MaxWert = analog.m_MaxWert
                If analog.Darstellung = 1 Then
                    stfrmNumerisch.sMaxWert = Math.Round(stfrmNumerisch.MaxWert, 2).ToString
                Else
                    stfrmNumerisch.sMaxWert = stfrmNumerisch.MaxWert.ToString
                End If

            Else
                If analog.PVADResse.BitAnzahl = 32 Then
                    If analog.Darstellung = 1 Then
                        stfrmNumerisch.MaxWert = Single.MaxValue
                        stfrmNumerisch.sMaxWert = Single.MaxValue.ToString
                    Else
                        stfrmNumerisch.MaxWert = Integer.MaxValue
                        stfrmNumerisch.sMaxWert = Integer.MaxValue.ToString
                    End If
                Else
                    stfrmNumerisch.MaxWert = Int16.MaxValue
                    stfrmNumerisch.sMaxWert = Int16.MaxValue.ToString
                End If

            End If


            ' A Faktor other than 0 or 1 sets the decimal places from GetNachkommastellen. This
            ' overrides the 2 decimals chosen for type 5.
            If analog.Faktor <> 1 AndAlso analog.Faktor <> 0 Then
                stfrmNumerisch.Komma = GetNachkommastellen(analog.Faktor)
            End If

            Dim AnswerBox As DialogResult
            AnswerBox = Frm.ShowDialog() 'Click OK
            ' An OK with an empty string counts as no entry, so nothing is logged or written.
            If AnswerBox = DialogResult.OK And stfrmNumerisch.sValue <> "" Then


                SysLog(2, "ANALOG_CHANGE TO " & m_iBildIndex.ToString, m_iBildIndex, CType(sender, CSteuerelement).Feldnummer, CType(sender, CSteuerelement).Feldname, "", "", "")


                wert = ConvertString2Double(stfrmNumerisch.sValue)


                ' Reverses the display scaling as raw = (entered - Offset) / Faktor. For example,
                ' an entry of 25 with Offset 5 and Faktor 0.1 gives 20 / 0.1 = 200. A Faktor of 0
                ' or 1 skips the division.
                wert = stfrmNumerisch.value
                wert -= analog.Offset

                If analog.Faktor <> 0 And analog.Faktor <> 1 Then ' Faktor eingegeben
                    wert = wert / analog.Faktor
                End If

                EingabeErfolgt(analog.Feldnummer)


                Dim flagIsArray As Boolean = False

                ' Variable type 8 marks an array variable, whose element at ArrayItem is written
                ' instead of the whole process value.
                Select Case VDF(analog.PVADResse.GR, analog.PVADResse.PV).VariablenTyp
                    Case 8
                        flagIsArray = True
                End Select

                If flagIsArray = True Then

                    If analog.Darstellung = 1 Then
                        ' Real
                        cScriptVdf.WriteArrayItemReal(analog.PVADResse.GR, analog.PVADResse.PV, analog.ArrayItem, CSng(wert))
                    Else


                        ' Widths up to 16 bits use WriteArrayItem and exactly 32 bits use
                        ' WriteArrayItemDint, so any other width writes nothing. CInt rounds half
                        ' to even; for example, 2.5 becomes 2.
                        If analog.PVADResse.BitAnzahl <= 16 Then
                            cScriptVdf.WriteArrayItem(analog.PVADResse.GR, analog.PVADResse.PV, analog.ArrayItem, CInt(wert))
                        End If
                        If analog.PVADResse.BitAnzahl = 32 Then
                            cScriptVdf.WriteArrayItemDint(analog.PVADResse.GR, analog.PVADResse.PV, analog.ArrayItem, CInt(wert))
                        End If
                    End If

                Else

                    ' Darstellung 1 selects the real-number write. All other representations go
                    ' through SchreibePV.
                    If analog.Darstellung = 1 Then
                        SchreibePVReal(wert, analog.PVADResse)
                    Else
                        SchreibePV(wert, analog.PVADResse)
                    End If
                End If

            End If

            ' The group list receives the previous OldValue. OldValue then takes the new raw
            ' value, that is the value after offset and factor, but only when an entry was
            ' actually made.
            If glb_GroupActiveMode AndAlso Not analog.FieldgroupableBlocked Then
                SetGroupListValues(analog, analog.OldValue)
                If AnswerBox = DialogResult.OK And stfrmNumerisch.sValue <> "" Then analog.OldValue = wert

            End If

            If GLB_GroupFieldsSimple AndAlso Not analog.FieldgroupableBlocked Then
                SetGroupRectList(analog)
            End If

            ' Reached after both OK and cancel, so the dialog is always disposed and the desktop
            ' globals are always restored.
            Frm.Dispose()
            Frm = Nothing

            glb_DesktopX = iDesktopX
            glb_DesktopY = iDesktopY

        End If
    End Sub


    ''' <summary>
    ''' Resets lastActivity and asks for a password for the current user. The function returns the
    ''' entered text, or "" on cancel, so a caller cannot tell a cancel from an empty password.
    ''' </summary>
    Private Function PasswortEingeben() As String
        Dim Frm As frmAlphaCode
        Dim Passwort As String = ""

        ' Rück von Info Dialog , doch noch eingeloggt ?
        lastActivity = System.DateTime.Now


        Frm = New frmAlphaCode(BenutzerVerwaltung.Akt_Benutzer.Benutzername, Passwort)
        Dim AnswerBox As DialogResult
        AnswerBox = Frm.ShowDialog
        If AnswerBox = DialogResult.OK Then
            Passwort = Frm.Passwort
            Frm.Dispose()
            Frm = Nothing
            Return Passwort
        Else
            Frm.Dispose()
            Frm = Nothing
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns True only after every check passes. Log code 30 marks a wrong password, 33 and 34 a
    ''' missing permission in the two modes, and 31 success.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Berechtigung As Integer) As Boolean
        '##########################################################
        '#
        '# Name                :   BERECHTIGUNGVORHANDEN
        '# Parameter
        '# Eingabe             :   Berechtigung
        '# Ausgabe             :   Boolean
        '# Beschreibung        :   Funktion prüft , ob aufgerufener Benutzer Berechtigung hat
        '#
        '####################################################################


        Static abfragen As Boolean = False


        ' Re-entry guard, kept per form instance. A nested call while a login dialog is open
        ' returns the default False and leaves the flags untouched.
        If abfragen Then Exit Function

        abfragen = True
        ' RemoteBildSteuerungAus stays True for the whole check. Every exit below, apart from the
        ' guard above, sets it back to False.
        RemoteBildSteuerungAus = True


        Dim passwort As String
        Dim user As String

        passwort = ""
        user = ""

        ' With PasswortNotwendig set, the user must log in on every call. Otherwise the dialog
        ' appears only when the current permissions do not cover the request.
        If BenutzerVerwaltung.PasswortNotwendig Then

            ' Rück von Info Dialog , doch noch eingeloggt ?
            user = BenutzerVerwaltung.Akt_Benutzer.Benutzername
            ' The preset user name falls back from the current user to glb_OldUsername and then to
            ' the first entry in BenutzerVerwaltung.
            If user.Length < 1 Then
                If glb_OldUsername.Length > 0 Then
                    user = glb_OldUsername
                Else
                    user = BenutzerVerwaltung(0).Benutzername
                End If
            End If

            Dim Frm As frmAlphaCode
            Frm = New frmAlphaCode(user, passwort)
            Dim AnswerBox As DialogResult
            AnswerBox = Frm.ShowDialog
            If AnswerBox = DialogResult.OK Then
                user = Frm.Username
                passwort = Frm.Passwort
            Else
                ' Cancelling the login counts as a refusal and writes no log entry.
                abfragen = False
                RemoteBildSteuerungAus = False
                Frm.Dispose()
                Frm = Nothing
                BerechtigungVorhanden = False
                Exit Function
            End If

            user = Frm.Username
            passwort = Frm.Passwort
            Frm.Dispose()
            Frm = Nothing

            ' ist Benutzer aktiv ?
            If BenutzerVerwaltung.BenutzerAktiv(user) = False Then
                ' An inactive user is refused before the password is checked, and no log entry is
                ' written.
                abfragen = False
                RemoteBildSteuerungAus = False
                BerechtigungVorhanden = False
                Exit Function
            End If

            ' prüfen ob Passwort korrekt ist
            If BenutzerVerwaltung.Anmelden(user, passwort) = False Then
                SysLog(30, "", 0, 0, "", "", "", user)
                abfragen = False
                RemoteBildSteuerungAus = False
                BerechtigungVorhanden = False
                Exit Function
            End If

            ' Berechtigung prüfen
            If BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) = False Then
                SysLog(33, "", 0, 0, "", "", "", user)
                abfragen = False
                RemoteBildSteuerungAus = False
                BerechtigungVorhanden = False
                Exit Function
            Else
                SysLog(31, "", 0, 0, "", "", "", user)

                ' Only this mandatory-login branch records the login time, and only when
                ' glbSaveUserLoginTime is above 0.
                If glbSaveUserLoginTime > 0 Then
                    BenutzerVerwaltung.SaveUserLogin(1, glbSaveUserLoginTime)
                End If


            End If

        Else ' Es muss sich keiner anmelden , Anmeldung nur bei Zugriffsberechtigungen


            ' The first permission check decides whether a dialog is needed at all; if it passes,
            ' the function goes straight to the success path.
            If BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) = False Then

                Dim Frm As frmAlphaCode
                Frm = New frmAlphaCode(BenutzerVerwaltung.Akt_Benutzer.Benutzername, passwort)
                Dim AnswerBox As DialogResult
                AnswerBox = Frm.ShowDialog
                If AnswerBox = DialogResult.OK Then
                    user = Frm.Username
                    passwort = Frm.Passwort
                Else
                    'passwort nicht ok
                    abfragen = False
                    RemoteBildSteuerungAus = False
                    Frm.Dispose()
                    Frm = Nothing
                    BerechtigungVorhanden = False
                    Exit Function
                End If

                user = Frm.Username
                passwort = Frm.Passwort

                Frm.Dispose()
                Frm = Nothing

                ' The permission check that failed above is repeated after Anmelden, and only this
                ' second result decides the outcome.
                If BenutzerVerwaltung.Anmelden(user, passwort) = False Then
                    SysLog(30, "", 0, 0, "", "", "", user)
                    abfragen = False
                    RemoteBildSteuerungAus = False
                    BerechtigungVorhanden = False
                    Exit Function
                End If

                If BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) = False Then
                    SysLog(34, "", 0, 0, "", "", "", user)
                    abfragen = False
                    RemoteBildSteuerungAus = False
                    BerechtigungVorhanden = False
                    Exit Function
                Else
                    SysLog(31, "", 0, 0, "", "", "", user)
                End If
            End If
        End If

        ' Success path: the guard and the remote flag are cleared before True is returned.
        abfragen = False
        RemoteBildSteuerungAus = False
        BerechtigungVorhanden = True

    End Function

    ''' <summary>
    ''' Never shows a dialog. When a login is mandatory it returns False outright; otherwise it
    ''' returns the plain permission check of the current state.
    ''' </summary>
    Public Function BerechtigungVorhandenOhneDialog(ByVal Berechtigung As Integer) As Boolean
        '##########################################################################################
        '#
        '# Name                :BERECHTIGUNG_VORHANDENOHNEDIALOG
        '# Parameter
        '# Eingabe             :Berechtigung
        '# Ausgabe             :boolean
        '# Beschreibung        :Funktion prüft , ob aufgerufener Benutzer Berechtigung hat
        '#                      ohne Meldung des Anmeldeformulares
        '#
        '##########################################################################################
        If BenutzerVerwaltung.PasswortNotwendig = True Then
            BerechtigungVorhandenOhneDialog = False
            Exit Function
        End If

        ' Berechtigung prüfen
        If BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung) = False Then

            BerechtigungVorhandenOhneDialog = False
            Exit Function

        End If

        BerechtigungVorhandenOhneDialog = True

    End Function

End Class
