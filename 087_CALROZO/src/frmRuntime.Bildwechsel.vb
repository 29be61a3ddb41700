' Handles input on time and date fields, every picture change of the runtime form, and the
' teardown of a picture's controls. A click on a time or date field opens a numeric input dialog.
' The dialog's limits come from process addresses or from fixed defaults, and the result is
' written back, logged and passed to group editing. Menu switches, script calls through
' Calling_Picture and menu fields all end in Menüfeld_Click. That method either opens or closes a
' picture-in-picture window, or stores the target picture in glbMenüBildWechsel. A stack of
' PicturePushPop_struct entries holds the picture number and the six global offsets so that index
' -1 can go back, while -2 and -3 step to the previous or next picture file on disk.
#Region "Imports"

Imports System.IO
Imports System.Threading

Imports System.Collections.Generic

Imports CALROZO.CLevelControl

Imports CALROZO.CDiagramm

Imports CALROZO.ChartDirector

Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports CALROZO.partial_MacroFile_Class

#End Region

Partial Public Class frmRuntime
    Inherits Form

#Region "Propertys"

    ' Position im Bildformat
    ' Bild im Bild
    ' Parent Form (Bild im Bild)
    ' Bildindex vor dem Bildaufruf
    ' intern Liste von gedrückten Feldern

#End Region

#Region "Events"

    ''' <summary>
    ''' Opens the time input dialog for a CZeit field and writes the entered value to the field's
    ''' process address. While the dialog runs, the global desktop origin is switched to this form's
    ''' position and then put back. The key-state timer is off during the dialog and is switched on
    ''' again in the error path as well.
    ''' </summary>
    Private Sub Zeit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i_pvValue As String
            Dim fd_Numerisch As frmNumerisch
            Dim xoldDesktop As Integer
            Dim yoldDesktop As Integer
            Dim sz As Rectangle
            Dim xf As CZeit = sender

            AktuellesEingabeFeld = xf.Feldnummer

            xoldDesktop = glb_DesktopX
            yoldDesktop = glb_DesktopY
            glb_DesktopX = Me.Left
            glb_DesktopY = Me.Top

            ' In group edit mode a click only toggles the field's selection and opens no dialog. A
            ' field blocked for grouping is switched straight back, so it can never stay chosen.
            If glb_GroupEditMode = True Then
                xf.GroupMode_Choosen = Not xf.GroupMode_Choosen
                If xf.GroupMode_Choosen = True AndAlso xf.FieldgroupableBlocked = True Then
                    xf.GroupMode_Choosen = False
                End If
                xf.Invalidate()
                glb_DesktopX = xoldDesktop
                glb_DesktopY = yoldDesktop
                Exit Sub
            End If

            'Timer abschalten
            KeyStateTimer.Enabled = False
            ' Both sides of And are evaluated, but BerechtigungVorhanden is asked only when
            ' password management is 1 and the field's password number is above zero. A field with
            ' password 0 is therefore always editable.
            If ((xf.Passwort > 0 And Projekt.PasswortVerwaltung = 1) AndAlso Not BerechtigungVorhanden(xf.Passwort)) Then
                KeyStateTimer.Enabled = True
                glb_DesktopX = xoldDesktop
                glb_DesktopY = yoldDesktop
                Exit Sub
            End If

            sz.X = xf.Left
            sz.Y = xf.Top
            sz.Width = xf.Width
            sz.Height = xf.Height

            ' The constructor gets the time flag, the field's division and its bounds. The limits
            ' below go into the shared stfrmNumerisch after construction but before ShowDialog.
            Dim szkomma As New Rectangle(-1, -1, 0, 0)
            'frmNumerisch mit Zeitflag und Rectangle-Objekt belegen
            '27.08.12
            fd_Numerisch = New frmNumerisch(True, False, CType(xf.Teilung, ZeitfeldTeilung), sz, szkomma)

            ' A minimum address with BitAnzahl above zero supplies the limit at runtime, formatted
            ' with the field's division. Without such an address, fixed bounds apply for division
            ' 60 or 100 only; any other division leaves the minimum in stfrmNumerisch as it
            ' already was.
            If xf.MinAdresse.BitAnzahl > 0 Then
                stfrmNumerisch.MinWert = LesePVA(xf.MinAdresse)
                stfrmNumerisch.sMinWert = FormatiereZeitWert(CInt(stfrmNumerisch.MinWert), xf.Teilung)
            Else
                If xf.Teilung = 60 Then stfrmNumerisch.MinWert = -54607 : stfrmNumerisch.sMinWert = "-546:07"
                If xf.Teilung = 100 Then stfrmNumerisch.MinWert = -1 : stfrmNumerisch.sMinWert = "-00:01"
            End If
            ' The maximum follows the same rule as the minimum, with its own fixed bounds per
            ' division.
            If xf.MaxAdresse.BitAnzahl > 0 Then
                stfrmNumerisch.MaxWert = LesePVA(xf.MaxAdresse)
                stfrmNumerisch.sMaxWert = FormatiereZeitWert(CInt(stfrmNumerisch.MaxWert), xf.Teilung)
            Else
                If xf.Teilung = 60 Then stfrmNumerisch.MaxWert = 54607 : stfrmNumerisch.sMaxWert = "546:07"
                If xf.Teilung = 100 Then stfrmNumerisch.MaxWert = 32767 : stfrmNumerisch.sMaxWert = "327:67"
            End If

            stfrmNumerisch.sValue = xf.Text
            'frmNumerisch vorschlag ZeitString setzen mit wert
            fd_Numerisch.ZeitString = xf.Text
            ' The value before editing is captured as a string now, so the log entry can show old
            ' and new value side by side and the group update receives the old value.
            i_pvValue = LesePVA(xf.PVADResse).ToString

            ' Only OK writes to the address. Cancel leaves it untouched but still runs
            ' EingabeErfolgt and the group updates below.
            If fd_Numerisch.ShowDialog() = DialogResult.OK Then
                Dim kontrol As CSteuerelement = CType(sender, CSteuerelement)

                SysLog(2, "TIME INPUT", m_iBildIndex, kontrol.Feldnummer, kontrol.Feldname, i_pvValue, fd_Numerisch.Zeit.ToString, "")
                SchreibePVA(xf.PVADResse, fd_Numerisch.Zeit)
            End If

            fd_Numerisch.Dispose() : fd_Numerisch = Nothing

            glb_DesktopX = xoldDesktop
            glb_DesktopY = yoldDesktop

            ' EingabeErfolgt and both group steps run whatever the dialog returned. The group list
            ' gets the pre-edit value through CDbl, and a field blocked for grouping is never
            ' passed on.
            EingabeErfolgt(xf.Feldnummer)
            ' 16.11.2017
            If glb_GroupActiveMode = True AndAlso xf.FieldgroupableBlocked = False Then
                SetGroupListValues(xf, CDbl(i_pvValue))
            End If

            If GLB_GroupFieldsSimple = True AndAlso xf.FieldgroupableBlocked = False Then
                SetGroupRectList(xf)
            End If
            'Timer einschalten
            'Timer aktivieren
            KeyStateTimer.Enabled = True
        Catch ex As Exception
            ' Any exception is only reported through DebugMeldung; the timer is switched on again
            ' so key polling continues.
            DebugMeldung("ERR ZEIT_Click:" & ex.ToString, 0)
            KeyStateTimer.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Date counterpart of Zeit_Click: it uses the date flag and no time division. Unlike time
    ''' input, the address is written before logging, and both group updates run only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub Datum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i_pvValue As String
        Dim DatumFeld As CDatum = sender
        Dim DatumEingabe As frmNumerisch

        AktuellesEingabeFeld = DatumFeld.Feldnummer

        Dim xoldDesktop As Integer = glb_DesktopX
        Dim yoldDesktop As Integer = glb_DesktopY
        glb_DesktopX = Me.Left
        glb_DesktopY = Me.Top

        ' A group-edit click toggles the selection and leaves immediately, without opening the
        ' dialog.
        If glb_GroupEditMode = True Then
            DatumFeld.GroupMode_Choosen = Not DatumFeld.GroupMode_Choosen
            If DatumFeld.GroupMode_Choosen = True AndAlso DatumFeld.FieldgroupableBlocked = True Then
                DatumFeld.GroupMode_Choosen = False
            End If
            DatumFeld.Invalidate()
            Exit Sub
        End If
        KeyStateTimer.Enabled = False
        If ((DatumFeld.Passwort > 0 And Projekt.PasswortVerwaltung = 1) AndAlso Not BerechtigungVorhanden(DatumFeld.Passwort)) Then
            KeyStateTimer.Enabled = True
            Exit Sub
        End If
        Dim sz As Rectangle

        sz.X = DatumFeld.Left
        sz.Y = DatumFeld.Top
        sz.Width = DatumFeld.Width
        sz.Height = DatumFeld.Height

        Dim szdatum As New Rectangle(-1, -1, 0, 0)
        DatumEingabe = New frmNumerisch(False, True, ZeitfeldTeilung.KEINE, sz, szdatum)

        ' Without limit addresses the fixed bounds 0 and 3112 are used with empty display strings,
        ' so no limit text is formatted.
        If DatumFeld.MinAdresse.BitAnzahl > 0 Then
            stfrmNumerisch.MinWert = LesePVA(DatumFeld.MinAdresse)
            stfrmNumerisch.sMinWert = FormatiereDatumWert(CInt(stfrmNumerisch.MinWert))
        Else
            stfrmNumerisch.MinWert = 0
            stfrmNumerisch.sMinWert = ""
        End If
        If DatumFeld.MaxAdresse.BitAnzahl > 0 Then
            stfrmNumerisch.MaxWert = LesePVA(DatumFeld.MaxAdresse)
            stfrmNumerisch.sMaxWert = FormatiereDatumWert(CInt(stfrmNumerisch.MaxWert))
        Else
            stfrmNumerisch.MaxWert = 3112
            stfrmNumerisch.sMaxWert = ""
        End If

        stfrmNumerisch.sValue = DatumFeld.Text
        DatumEingabe.DatumString = DatumFeld.Text
        ' The pre-edit value is read before the dialog so the log can record it next to the new
        ' date.
        i_pvValue = LesePVA(DatumFeld.PVADResse).ToString

        If DatumEingabe.ShowDialog() = DialogResult.OK Then
            SchreibePVA(DatumFeld.PVADResse, DatumEingabe.Datum)
            Dim kontrol As CSteuerelement = CType(sender, CSteuerelement)

            SysLog(2, "DATE INPUT", m_iBildIndex, kontrol.Feldnummer, kontrol.Feldname, i_pvValue, DatumEingabe.Datum.ToString, "")
            '23.11.09 simple-gruppierung !!
            If GLB_GroupFieldsSimple = True AndAlso DatumFeld.FieldgroupableBlocked = False Then
                SetGroupRectList(DatumFeld)
            End If

            If glb_GroupActiveMode = True AndAlso DatumFeld.FieldgroupableBlocked = False Then
                SetGroupListValues(DatumFeld, CDbl(i_pvValue))
            End If

        End If

        DatumEingabe.Dispose() : DatumEingabe = Nothing

        glb_DesktopX = xoldDesktop
        glb_DesktopY = yoldDesktop

        ' Runs after cancel too, just as in time input.
        EingabeErfolgt(DatumFeld.Feldnummer)

        'Timer einschalten
        KeyStateTimer.Enabled = True

    End Sub

#End Region

#Region "Functions/Sub"

    ''' <summary>
    ''' Reports whether a picture index can be shown. The navigation codes -1, -2 and -3 are always
    ''' accepted, and 0 never is. Any other number needs both the field object file and the PNG
    ''' image in the project folder.
    ''' </summary>
    Function BildVorhanden(ByVal Bildnr As Integer) As Boolean
        Dim Bildobjektdatei As String
        Dim bildDatei As String

        Try
            If Bildnr = -1 Or Bildnr = -2 Or Bildnr = -3 Then
                Return True
            End If

            If Bildnr = 0 Then
                Return False
            End If

            ' The number is padded to at least three digits, so 7 gives FELDB007 and BILD_007.png,
            ' while 1234 stays FELDB1234. The names are concatenated directly, so m_ProjectFolder
            ' must end with a path separator.
            Bildobjektdatei = m_ProjectFolder & "FELDB" & Bildnr.ToString("D3")
            'checkBildObjektDate muss vorhanden sein ( gibt jedem bild ein vaild)
            If Not File.Exists(Bildobjektdatei) Then
                Return False
            End If
            ' gibt jedem bild ein vaild
            bildDatei = m_ProjectFolder & "BILD_" & Bildnr.ToString("D3") & ".png"
            If Not File.Exists(bildDatei) Then
                Return False
            End If

            ' On an exception the function falls through and returns the default False.
            Return True

        Catch ex As Exception
            ' Bild unbekannt
        End Try

    End Function

    ''' <summary>
    ''' Lets a menu switch use the same navigation path as a menu field. It copies the switch's
    ''' number, name, password, offsets, picture-in-picture flag and position into a fresh CMenü,
    ''' then calls Menüfeld_Click.
    ''' </summary>
    Sub MenüSchalter_Click(ByVal sender As CMenüSchalter, ByVal e As CMenüKlickEventArgs)
        'ab Version 10.9.8
        Dim m As New CMenü
        Dim menukick As CMenüKlickEventArgs

        m.Feldnummer = sender.Feldnummer
        m.Feldname = sender.Feldname
        m.Passwort = sender.Passwort
        m.Bild_Offset_GR = sender.Bild_Offset_GR
        m.Bild_Offset_PV = sender.Bild_Offset_PV
        m.Bild_Offset_Array = sender.Bild_Offset_Array
        m.Bild_Offset_Station = sender.Bild_Offset_Station
        m.Bild_Offset_Datenbereich = sender.Bild_Offset_Datenbereich
        m.Bild_Offset_Offset = sender.Bild_Offset_Offset
        m.BildImBild = sender.BildImBild

        m.BildinBild_X = sender.BildinBild_X
        m.BildinBild_Y = sender.BildinBild_Y

        m.Left = sender.Left
        m.Top = sender.Top

        ' The new event arguments carry only the target picture index from the original click.
        menukick = New CMenüKlickEventArgs()

        menukick.BildIndex = e.BildIndex
        Menüfeld_Click(m, menukick)
        m = Nothing
        menukick = Nothing

    End Sub

    'Methode aufräumen
    Sub ClearMem()
        Dim tTACHN80 As Long = Environment.TickCount
        Dim tForRemoveRegion As Long = Environment.TickCount
        Dim tStartForRemoveRegion As Long = Environment.TickCount

        Dim cx As Integer
        Dim cxAnzahl As Integer
        Dim ibox As Integer
        Dim xfiboxAnzahl As Integer
        Dim xf As CSteuerelement
        Dim t As Exception


        Try
            ' Clear_Active stays True while the lists and controls are torn down, and is set back
            ' only once the controls are cleared.
            Clear_Active = True
            'BildVDFListe löschen
            BildVDFListe.Clear()
            'Feldlisten clearen
            If Eingabefeldliste.Count > 0 Then
                Eingabefeldliste.Clear()
            End If
            If SkalaFeldListe.Count > 0 Then
                SkalaFeldListe.Clear()
            End If
            If HotKeyListe.Count > 0 Then
                HotKeyListe.Clear()
            End If
            ' CControl entries are removed one by one from the end, and whatever else remains is
            ' cleared in one go. The entries are not disposed here.
            If labelliste IsNot Nothing Then
                If labelliste.Count > 0 Then
                    For i As Integer = labelliste.Count - 1 To 0 Step -1
                        If TypeOf labelliste(i) Is CControl Then
                            'Change 05.05.2021
                            labelliste(i) = Nothing
                            labelliste.RemoveAt(i)
                        End If

                    Next
                    If labelliste.Count > 0 Then labelliste.Clear()
                End If
            End If
            ' Status label fields are disposed before the list is emptied, because they are
            ' objects created for this picture alone.
            If m_labelFieldsWithStatus IsNot Nothing Then
                For c = m_labelFieldsWithStatus.Count - 1 To 0 Step -1
                    If m_labelFieldsWithStatus.Item(c) IsNot Nothing Then
                        m_labelFieldsWithStatus.Item(c).Dispose()
                        m_labelFieldsWithStatus.Item(c) = Nothing
                    End If
                Next
                If m_labelFieldsWithStatus.Count > 0 Then m_labelFieldsWithStatus.Clear()

            End If

            If m_pressedFields IsNot Nothing Then m_pressedFields.Clear()

            ' The effect table is emptied before the controls go, so no entry refers to a disposed
            ' field.
            ClearEffectHashtable()

            tStartForRemoveRegion = Environment.TickCount

            cx = Me.Controls.Count

            ' Locking the Controls collection serializes this teardown with any other code that
            ' locks the same collection.
            SyncLock Me.Controls

                ' Walking backward keeps the indexes of controls not yet visited valid if the
                ' collection shrinks. The region and background image are released before the
                ' control itself is disposed; a field that holds the screen's own background
                ' (transparent fields) leaves it to the screen, which paints with it until the
                ' next picture replaces it.
                For cx = cx - 1 To 0 Step -1
                    If Controls(cx) IsNot Nothing Then
                        If TypeOf Controls(cx) Is CSteuerelement Then
                            xf = CType(Controls(cx), CSteuerelement)
                            xf.RemoveRegion()
                            If xf.Hintergrundbild IsNot Nothing AndAlso xf.Hintergrundbild IsNot m_Hintergrundbild Then
                                xf.Hintergrundbild.Dispose()
                                xf.Hintergrundbild = Nothing
                            End If
                            xf.Dispose()
                        Else
                            Dim regionStackman As Integer = RegionStack
                        End If
                    End If
                Next
                ' Clearing after the loop also drops controls that are not CSteuerelement; those
                ' are not disposed here.
                Controls.Clear()

                ' The container list is emptied inside the lock, together with the controls it
                ' refers to.
                ContainerListeClear()

            End SyncLock

            Clear_Active = False

            'Hintergrundbild entladen !
            If Projekt.SymboleEntladen = 1 Then
                ClearSymbolFromCache()
            End If


        Catch ex As Exception
            ' Errors are shown to the user with message and stack trace, and are not rethrown.
            t = ex
            cScriptCALROZO.eMsgbox("Error ClearMem" & vbCrLf & t.StackTrace & vbCrLf & vbCrLf & t.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Entry for script code to change picture. It suppresses a call that repeats the last accepted
    ''' one, then passes a synthetic menu field to Menüfeld_Click.
    ''' </summary>
    Public Sub Calling_Picture(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, _
                               Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, _
                               Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, _
                               Optional ByVal Offset_Array As Integer = 0, _
                               Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")

        ' Static locals keep their values between calls (per form instance) and hold the
        ' parameters of the last call that got through.
        Static iOldBildVector As Integer
        Static OldOffset_GR As Integer
        Static Oldoffset_PV As Integer
        Static OldOffset_Array As Integer
        Static OldOffset_Remote1 As Integer
        Static OldOffset_Remote2 As Integer
        Static OldOffset_Remote3 As Integer
        Static OldbildInbild As Integer
        Static OldX As Integer
        Static OldY As Integer


        ' Picture 0 is ignored outright.
        If PictureNumber = 0 Then Exit Sub

        ' Syncing with glbMenüBildWechsel means a change made elsewhere unblocks a repeat.
        ' Example: after calling picture 12, a menu change to 5 sets the global to 5, so calling
        ' 12 again passes.
        If iOldBildVector <> glbMenüBildWechsel Then iOldBildVector = glbMenüBildWechsel

        ' Offsets -1/-1 are turned into 0/0 and skip the duplicate check, so such a call always
        ' goes through.
        If Offset_GR = -1 AndAlso Offset_pv = -1 Then
            Offset_GR = 0
            Offset_pv = 0
        Else

            ' All parameters must match to block the call. The remote strings are compared to
            ' integers by numeric conversion, so non-numeric text raises an InvalidCastException
            ' that this method does not catch.
            If iOldBildVector = PictureNumber AndAlso OldOffset_GR = Offset_GR AndAlso
                Oldoffset_PV = Offset_pv AndAlso
                OldOffset_Array = Offset_Array AndAlso
                OldOffset_Remote1 = Offset_Remote1 AndAlso
                OldOffset_Remote2 = Offset_Remote2 AndAlso
                OldOffset_Remote3 = Offset_Remote3 AndAlso
                OldbildInbild = BildInBild AndAlso _
                OldX = X AndAlso OldY = Y Then ' gleichen Bildvektor ist immer abzublocken
                Exit Sub
            End If
        End If

        ' The accepted call becomes the new reference for the next duplicate check.
        OldOffset_GR = Offset_GR
        Oldoffset_PV = Offset_pv
        OldOffset_Array = Offset_Array
        OldOffset_Remote1 = Offset_Remote1
        OldOffset_Remote2 = Offset_Remote2
        OldOffset_Remote3 = Offset_Remote3
        OldbildInbild = BildInBild
        OldX = X
        OldY = Y
        iOldBildVector = PictureNumber

        ' Field number 0 and password 0 let the password check in Menüfeld_Click pass. The field
        ' name only identifies the caller in the log.
        Dim ex As New CMenü
        ex.Feldnummer = 0
        ex.Feldname = "VBASIC calrozo.Call_Picture"
        ex.Passwort = 0

        ex.Bild_Offset_GR = Offset_GR
        ex.Bild_Offset_PV = Offset_pv
        ex.Bild_Offset_Array = Offset_Array

        ' The second assignment stores the same array offset again and changes nothing.
        ex.Bild_Offset_Array = Offset_Array

        ex.Bild_Offset_Station = Offset_Remote1
        ex.Bild_Offset_Datenbereich = Offset_Remote2
        ex.Bild_Offset_Offset = Offset_Remote3
        ex.BildImBild = BildInBild
        ex.BildinBild_X = X
        ex.BildinBild_Y = Y
        '11.08.2010
        Dim menukick As New CMenüKlickEventArgs()

        ' The target index goes through the event arguments; the CMenü carries the offsets and the
        ' picture-in-picture settings.
        menukick.BildIndex = PictureNumber
        Menüfeld_Click(ex, menukick)
        ex = Nothing

    End Sub

    ''' <summary>
    ''' Builds the same synthetic menu field as Calling_Picture but keeps no state, so every call
    ''' with a non-zero number reaches Menüfeld_Click.
    ''' </summary>
    Public Sub Calling_Picture_ALT(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, _
                               Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, _
                               Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, _
                               Optional ByVal Offset_Array As Integer = 0, _
                               Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")

        If PictureNumber = 0 Then Exit Sub
        Dim ex As New CMenü
        ex.Feldnummer = 0
        ex.Feldname = "VBASIC calrozo.Call_Picture"
        ex.Passwort = 0

        ex.Bild_Offset_GR = Offset_GR
        ex.Bild_Offset_PV = Offset_pv
        ex.Bild_Offset_Array = Offset_Array

        ex.Bild_Offset_Array = Offset_Array

        ex.Bild_Offset_Station = Offset_Remote1
        ex.Bild_Offset_Datenbereich = Offset_Remote2
        ex.Bild_Offset_Offset = Offset_Remote3
        ex.BildImBild = BildInBild
        ex.BildinBild_X = X
        ex.BildinBild_Y = Y
        '11.08.2010
        Dim menukick As New CMenüKlickEventArgs()

        menukick.BildIndex = PictureNumber
        Menüfeld_Click(ex, menukick)
        ex = Nothing

    End Sub

    ''' <summary>
    ''' Central picture change. It checks password and picture existence, then takes one of three
    ''' paths: back from a picture-in-picture window, another picture from inside such a window, or
    ''' a change on the main form. On the main form the method builds nothing for itself; it only
    ''' records the target in glbMenüBildWechsel.
    ''' </summary>
    Sub Menüfeld_Click(ByVal sender As CMenü, ByVal e As CMenüKlickEventArgs)
        '17.01.14 cursor setzen !
        If MouseUnsichtbar Then ShowCursor(0)
        Dim zielbild As Integer
        Dim icontrol As CSteuerelement
        Dim SkipPushPop As Boolean

        AktuellesEingabeFeld = sender.Feldnummer

        ' Same password rule as the input fields; a refusal leaves without logging.
        If ((sender.Passwort > 0 And Projekt.PasswortVerwaltung = 1) AndAlso Not BerechtigungVorhanden(sender.Passwort)) Then
            Exit Sub
        End If

        ' BildVorhanden lets -1, -2 and -3 through. The upper bound is checked separately, so
        ' picture 300 with both files present is still rejected.
        If Not BildVorhanden(e.BildIndex) Then
            Exit Sub
        End If

        If e.BildIndex > 256 Then
            Exit Sub
        End If

        icontrol = CType(sender, CSteuerelement)

        ' Back from a picture-in-picture window: the parent's timer and input are re-enabled, the
        ' offsets saved when the window opened are restored, and the window closes.
        If e.BildIndex = -1 And m_bBildImBild = True Then    ' Bild im Bild und zurück aufgerufen
            If m_ParentForm Is Nothing Then Exit Sub

            ' StehtAn marks the handover while this window closes, and is reset before Close.
            Bildwechsel.StehtAn = True

            ' fr is pointed back at the parent, so later code works on the parent form.
            fr = m_ParentForm

            fr.KeyStateTimer.Enabled = True

            fr.Enabled = True

            Dim Sicherungsliste As PicturePushPop_struct = m_PicturePushPop.Pop()

            glb_BildOffset_GR = Sicherungsliste.Bild_Offset_GR
            glb_BildOffset_PV = Sicherungsliste.Bild_Offset_PV
            glb_BildOffset_Array = Sicherungsliste.Bild_Offset_Array
            glb_BildOffset_Station = Sicherungsliste.Bild_Offset_station
            glb_BildOffset_Datenbereich = Sicherungsliste.Bild_Offset_Datenbereich
            glb_BildOffset_Offset = Sicherungsliste.Bild_Offset_offset

            SysLog(2, "PICTURE_CHANGE TO " & m_iBildIndex.ToString, m_iBildIndex, icontrol.Feldnummer, icontrol.Feldname, "", "", "")

            EingabeErfolgt(sender.Feldnummer)
            '22.06.2010
            'Timer abschalten
            KeyStateTimer.Enabled = False

            Bildwechsel.StehtAn = False

            Me.Close()


        ElseIf e.BildIndex > 0 And m_bBildImBild = True Then      ' weiteres Bild im Bild aufgerufen
            If m_ParentForm Is Nothing Then Exit Sub

            Bildwechsel.StehtAn = True

            Dim old_fr As frmRuntime

            old_fr = fr

            ' 26.02.2020 
            fr = m_ParentForm

            fr.KeyStateTimer.Enabled = True

            fr.Enabled = True

            ' The pop discards the entry saved when this window opened; the offsets are taken from
            ' the sender instead.
            Dim Sicherungsliste As PicturePushPop_struct = m_PicturePushPop.Pop()

            glb_BildOffset_GR = icontrol.Bild_Offset_GR
            glb_BildOffset_PV = icontrol.Bild_Offset_PV
            glb_BildOffset_Array = icontrol.Bild_Offset_Array
            ' An empty string keeps the current global offset. The default -999 from
            ' Calling_Picture is not empty, so it is applied.
            If sender.Bild_Offset_Station.Length > 0 Then glb_BildOffset_Station = sender.Bild_Offset_Station
            If sender.Bild_Offset_Datenbereich.Length > 0 Then glb_BildOffset_Datenbereich = sender.Bild_Offset_Datenbereich
            If sender.Bild_Offset_Offset.Length > 0 Then glb_BildOffset_Offset = sender.Bild_Offset_Offset


            glbMenüBildWechsel = e.BildIndex

            Me.Close()

            old_fr = Nothing

            Bildwechsel.StehtAn = False

            SysLog(2, "PICTURE_CHANGE TO " & m_iBildIndex.ToString, m_iBildIndex, icontrol.Feldnummer, icontrol.Feldname, "", "", "")

            EingabeErfolgt(sender.Feldnummer)

        Else

            ' No picture change happens while either this form or the active form fr shows a
            ' picture format.
            If m_bBildImBild = True Or fr.BildImBild = True Then
                'Im Bildformat keine Bildwechsel ausführen
                Exit Sub
            End If

            ' sender.BildImBild: hier wird das eigentliche BIB ausgelöst: ist variable-property des Feldes - von "Piccall" gesetzt
            If sender.BildImBild = True And m_bBildImBild = False And Not e.BildIndex = BildIndex Then                  ' Bild im Bild wird aufgerufen

                ' 03.04.2020
                ' der folgende Code macht das Instanziieren wesentlich aufwändiger als es sein müßte;
                '   es bleibte nur an irgendein Grundcode-Überbleibsel aus der MIB-Entwicklung kleben
                Dim BiBform As New frmRuntime(True)    ' Mindestens diese eine Prop wird als TRUE übergeben
                ' it appears, that MIB form instantiation will dorm behind Main-Form, but must be shown first, or ChartDirector(-Instances) 
                ' will not be rendered in MIB
                BiBform.Visible = False

                ' Without picture format, the window title comes from htBN keyed by index minus
                ' one, falling back to a locale text.
                If BiBform.Bildformat = False Then
                    If htBN.ContainsKey(e.BildIndex - 1) Then
                        BiBform.Text = htBN(e.BildIndex - 1).ToString
                    Else
                        BiBform.Text = sLocale(32)
                    End If
                End If

                ' The current offsets are pushed before the sender's replace them; PictureNumber
                ' in this entry is left at its default.
                Dim neue_Sicherungsliste As New PicturePushPop_struct()

                neue_Sicherungsliste.Bild_Offset_GR = glb_BildOffset_GR
                neue_Sicherungsliste.Bild_Offset_PV = glb_BildOffset_PV
                neue_Sicherungsliste.Bild_Offset_Array = glb_BildOffset_Array
                neue_Sicherungsliste.Bild_Offset_station = glb_BildOffset_Station
                neue_Sicherungsliste.Bild_Offset_Datenbereich = glb_BildOffset_Datenbereich
                neue_Sicherungsliste.Bild_Offset_offset = glb_BildOffset_Offset

                m_PicturePushPop.Push(neue_Sicherungsliste)

                ' The sender's offsets must be global before BildErstellen, so the new picture is
                ' built with them.
                glb_BildOffset_GR = icontrol.Bild_Offset_GR
                glb_BildOffset_PV = icontrol.Bild_Offset_PV
                glb_BildOffset_Array = icontrol.Bild_Offset_Array
                If sender.Bild_Offset_Station.Length > 0 Then glb_BildOffset_Station = sender.Bild_Offset_Station
                If sender.Bild_Offset_Datenbereich.Length > 0 Then glb_BildOffset_Datenbereich = sender.Bild_Offset_Datenbereich
                If sender.Bild_Offset_Offset.Length > 0 Then glb_BildOffset_Offset = sender.Bild_Offset_Offset

                ' The picture is built, then its input field list, and only then is the window
                ' shown and positioned.
                BiBform.BildErstellen(e.BildIndex)
                '04.02.17
                BiBform.EingabeFeldListeAnlegen()

                If BiBform.Visible = False Then BiBform.Show()


                ' fr points at the new window, and the window keeps this form as its parent for
                ' the return path.
                fr = BiBform

                '14.02.19
                BiBform.m_ParentForm = Me

                ' Picture format uses the stored point. Otherwise the window opens at the form
                ' origin plus the control's position, then Adjust_window_to_Screen fits it to the
                ' screen. Example: form at 100,50 and control at 200,300 give 300,350 before
                ' adjustment.
                If BiBform.Bildformat = True Then
                    BiBform.Left = BiBform.m_bBildFormatPoint.X
                    BiBform.Top = BiBform.m_bBildFormatPoint.Y

                    SetActiveWindowPos(GetHwnd(BiBform), HWND_TOPMOST, BiBform.Left, BiBform.Top, 0, 0, 67)
                    SetActiveWindowPos(GetHwnd(BiBform), HWND_TOP, BiBform.Left, BiBform.Top, 0, 0, 67)
                Else

                    Dim newx As Integer = Me.Left + icontrol.Left
                    Dim newy As Integer = Me.Top + icontrol.Top

                    Adjust_window_to_Screen(newx, newy, BiBform.Width, BiBform.Height)

                    BiBform.Location = New Point(newx, newy)

                    SetActiveWindowPos(GetHwnd(BiBform), HWND_TOPMOST, BiBform.Left, BiBform.Top, 0, 0, 67)
                    SetActiveWindowPos(GetHwnd(BiBform), HWND_TOP, BiBform.Left, BiBform.Top, 0, 0, 67)

                End If

                ' Explicit coordinates from the sender override the computed position; -1 means
                ' none was given.
                If sender.BildinBild_X <> -1 Then BiBform.Left = sender.BildinBild_X
                If sender.BildinBild_Y <> -1 Then BiBform.Top = sender.BildinBild_Y

                BiBform.Visible = True
                ' This form stays disabled and its timer stays off until the child window returns.
                KeyStateTimer.Enabled = False

                Me.Enabled = False

                SysLog(2, "PICTURE_CHANGE TO " & m_iBildIndex.ToString, m_iBildIndex, icontrol.Feldnummer, icontrol.Feldname, "", "", "")
                EingabeErfolgt(sender.Feldnummer)
            Else
                ' A picture-in-picture request for the picture already shown does nothing.
                If sender.BildImBild = True Then
                    Exit Sub
                Else
                    ' AbortFill is set before the target is chosen, and it stays set even if a
                    ' case below exits early.
                    AbortFill = True
                    zielbild = m_iBildIndex

                    Select Case e.BildIndex
                        Case -1 ' Zurück
                            ' With an empty stack, back does nothing and nothing is logged.
                            If m_PicturePushPop.Count = 0 Then
                                Exit Sub

                            End If

                            Dim vormerken_BildNr As Integer = m_iBildIndex
                            Dim Sicherungsliste As PicturePushPop_struct = m_PicturePushPop.Pop()

                            zielbild = Sicherungsliste.PictureNumber
                            glb_BildOffset_GR = Sicherungsliste.Bild_Offset_GR
                            glb_BildOffset_PV = Sicherungsliste.Bild_Offset_PV
                            glb_BildOffset_Array = Sicherungsliste.Bild_Offset_Array
                            glb_BildOffset_Station = Sicherungsliste.Bild_Offset_station
                            glb_BildOffset_Datenbereich = Sicherungsliste.Bild_Offset_Datenbereich
                            glb_BildOffset_Offset = Sicherungsliste.Bild_Offset_offset
                            ' SkipPushPop keeps the restored offsets from being overwritten by the
                            ' sender's below.
                            SkipPushPop = True   '  Schalter für IF-Abfrage

                        ' Searches downwards for the nearest field object file. Example: from
                        ' picture 5 with FELDB004 missing and FELDB003 present, the target is 3.
                        ' If nothing exists down to 1, the target stays the current picture and
                        ' nothing is pushed.
                        Case -2 '  find previous file   
                            Dim findeVorheriges As Integer = BildIndex
                            Dim DateiGefunden As Boolean = False
                            Do Until DateiGefunden = True
                                findeVorheriges -= 1
                                If findeVorheriges < 1 Then DateiGefunden = True
                                If DateiGefunden = False Then DateiGefunden = File.Exists(m_ProjectFolder & "FELDB" & findeVorheriges.ToString("D3"))
                            Loop
                            If DateiGefunden = True And findeVorheriges > 0 Then
                                Dim VorheriegesSicherungsliste As PicturePushPop_struct
                                VorheriegesSicherungsliste.PictureNumber = m_iBildIndex
                                VorheriegesSicherungsliste.Bild_Offset_GR = glb_BildOffset_GR
                                VorheriegesSicherungsliste.Bild_Offset_PV = glb_BildOffset_PV
                                VorheriegesSicherungsliste.Bild_Offset_Array = glb_BildOffset_Array
                                VorheriegesSicherungsliste.Bild_Offset_station = glb_BildOffset_Station
                                VorheriegesSicherungsliste.Bild_Offset_Datenbereich = glb_BildOffset_Datenbereich
                                VorheriegesSicherungsliste.Bild_Offset_offset = glb_BildOffset_Offset
                                m_PicturePushPop.Push(VorheriegesSicherungsliste)

                                zielbild = findeVorheriges

                            End If
                            ' vorheriges Bild findenm nicht BildVektor PushPopABFRAGECODE

                        Case -3
                            ' Searches upwards up to 9999 in the same way. The check below uses <
                            ' 9999, so a hit at exactly 9999 is not taken.
                            Dim NaechstesBild As Integer = BildIndex
                            Dim DateiGefunden As Boolean = False
                            Do Until DateiGefunden = True
                                NaechstesBild += 1
                                If NaechstesBild > 9999 Then DateiGefunden = True
                                If Not DateiGefunden = True Then DateiGefunden = File.Exists(m_ProjectFolder & "FELDB" & NaechstesBild.ToString("D3"))
                            Loop
                            If DateiGefunden = True And NaechstesBild < 9999 Then
                                Dim NachfolgendesSicherungsliste As PicturePushPop_struct

                                NachfolgendesSicherungsliste.PictureNumber = m_iBildIndex
                                NachfolgendesSicherungsliste.Bild_Offset_GR = glb_BildOffset_GR
                                NachfolgendesSicherungsliste.Bild_Offset_PV = glb_BildOffset_PV
                                NachfolgendesSicherungsliste.Bild_Offset_Array = glb_BildOffset_Array
                                NachfolgendesSicherungsliste.Bild_Offset_station = glb_BildOffset_Station
                                NachfolgendesSicherungsliste.Bild_Offset_Datenbereich = glb_BildOffset_Datenbereich
                                NachfolgendesSicherungsliste.Bild_Offset_offset = glb_BildOffset_Offset
                                m_PicturePushPop.Push(NachfolgendesSicherungsliste)

                                zielbild = NaechstesBild

                            End If

                        Case Else
                            ' hier haben wir ein konkretes Zielbild anzuspringen

                            'Kontrollieren ob Bild vorhanden ist über Index
                            If File.Exists(m_ProjectFolder & "FELDB" & e.BildIndex.ToString("D3")) = False Then

                                Exit Sub
                            End If

                            Dim Sicherungsliste As PicturePushPop_struct

                            Sicherungsliste.PictureNumber = m_iBildIndex
                            Sicherungsliste.Bild_Offset_GR = glb_BildOffset_GR
                            Sicherungsliste.Bild_Offset_PV = glb_BildOffset_PV
                            Sicherungsliste.Bild_Offset_Array = glb_BildOffset_Array
                            Sicherungsliste.Bild_Offset_station = glb_BildOffset_Station
                            Sicherungsliste.Bild_Offset_Datenbereich = glb_BildOffset_Datenbereich
                            Sicherungsliste.Bild_Offset_offset = glb_BildOffset_Offset

                            ' Selecting the picture already shown pushes nothing, so repeated
                            ' selection does not grow the back stack.
                            If e.BildIndex <> m_iBildIndex Then m_PicturePushPop.Push(Sicherungsliste)

                            zielbild = e.BildIndex

                    End Select

                    'SysLog wird hier immer aufgrufen
                    'sofern der Bildwechsel auch stattfindet
                    'oder Bildwechsel abgebrochen wird

                    SysLog(2, "PICTURE_CHANGE TO " & zielbild.ToString, m_iBildIndex, icontrol.Feldnummer, icontrol.Feldname, "", "", "")
                    ' Logging and EingabeErfolgt also happen when -2 or -3 found no file and the
                    ' target equals the current picture.
                    EingabeErfolgt(sender.Feldnummer)


                    ' Except when going back, the sender's offsets become global. Empty remote
                    ' strings keep the previous values.
                    If SkipPushPop = False Then    '  Schalter für IF-Abfrage, 
                        glb_BildOffset_GR = icontrol.Bild_Offset_GR
                        glb_BildOffset_PV = icontrol.Bild_Offset_PV
                        glb_BildOffset_Array = icontrol.Bild_Offset_Array

                        If sender.Bild_Offset_Station.Length > 0 Then glb_BildOffset_Station = sender.Bild_Offset_Station
                        If sender.Bild_Offset_Datenbereich.Length > 0 Then glb_BildOffset_Datenbereich = sender.Bild_Offset_Datenbereich
                        If sender.Bild_Offset_Offset.Length > 0 Then glb_BildOffset_Offset = sender.Bild_Offset_Offset
                    End If

                    ' The target is recorded in glbMenüBildWechsel, which Calling_Picture also
                    ' reads for its duplicate check.
                    glbMenüBildWechsel = zielbild

                End If
            End If
        End If
    End Sub

#End Region

End Class
