' Acts as a multi-purpose system field on a picture, and Mode decides its role: clock text, analog
' clock, picture name, blinking alarm indicator, alarm list, or a button for system functions and
' field grouping. Aktualisieren is polled repeatedly; it caches status values and calls Invalidate
' only when one of them changes. OnPaint then draws into the shared _bmpOff buffer and copies it
' to the screen. Clicks are deferred: ProcessUpEvent stores the release, and Aktualisieren raises
' the click once every mouse button is up. Group membership and alarm-list layout persist in
' per-picture, per-field files.
#Region "Imports"

Imports System.IO
Imports System.Drawing.Imaging

#End Region

''' <summary>
''' Klasse für ein Systemfeld
''' </summary>
Public Class Systemfeld
    Inherits CSchalter

#Region "Member"
    ''' <summary>
    ''' Selects which Select Case branch applies in OnPaint, OnClick, Aktualisieren, GetIndex and
    ''' isLocked. It is changed only through the Mode property.
    ''' </summary>
    Private _mode As Systemfeld_Modus
    ''' <summary>
    ''' Format passed to DateTime.Now.ToString in Aktualisieren. A format the runtime rejects yields
    ''' an empty text, because the exception is caught there.
    ''' </summary>
    Private _dateTimeFormatString As String = ""
    ''' <summary>
    ''' Last formatted clock text. Aktualisieren compares it case-insensitively with the new text,
    ''' and only a difference triggers a repaint.
    ''' </summary>
    Private _currentDateTimeString As String = ""
    ''' <summary>
    ''' Offscreen buffer shared by the DateTime, Analoguhr, Meldesystem and Bildname paint branches.
    ''' Each branch recreates it whenever its size no longer matches ClientSize. Dispose releases
    ''' it.
    ''' </summary>
    Private _bmpOff As Bitmap
    Private _screenBMP As Bitmap
    ''' <summary>
    ''' Set by ProcessUpEvent when a press ends inside the field. Aktualisieren clears it and then
    ''' raises the click, so the click runs on the refresh cycle and not inside the mouse handler.
    ''' </summary>
    Private _callOnClick As Boolean = False
    ''' <summary>
    ''' Copy of the release event (button and position) kept until Aktualisieren passes it to
    ''' MyBase.OnClick.
    ''' </summary>
    Private _mouseEventArgs As MouseEventArgs
    ''' <summary>
    ''' Cached Statusleiste.FehlerStehtAn. It is compared on each Aktualisieren, and GetIndex uses
    ''' it to choose the VKKInfo colour index.
    ''' </summary>
    Private _vkkError As Boolean
    ''' <summary>
    ''' Cached Statusleiste.Online. A change forces a repaint, and GetIndex maps online without
    ''' error to colour index 0.
    ''' </summary>
    Private _online As Boolean
    ''' <summary>
    ''' Cached Statusleiste.Grau for Meldesystem mode. When True, GetIndex returns colour index 1.
    ''' </summary>
    Private _meldeGrau As Boolean
    ''' <summary>
    ''' Blink phase, flipped every 500 ms by _blinkTimer. In Meldesystem mode, True paints this
    ''' field's own buffered frame and False leaves painting to the base class; alternating the two
    ''' produces the blink.
    ''' </summary>
    Private _blinkStatus As Boolean
    ''' <summary>
    ''' Makes sure initListview runs only once. Either Aktualisieren or FülleListe may be the first
    ''' to create the list.
    ''' </summary>
    Private _listViewInitialized As Boolean
    Private _smallImageList As ImageList
    ''' <summary>
    ''' Last MeldeSystem.lastChange already shown in the list. It starts at Date.MinValue, so the
    ''' first real change always triggers a refill.
    ''' </summary>
    Private _lastUpdate As Date = Date.MinValue
    ''' <summary>
    ''' False lists the alarm history (HoleMeldungsliste) and True lists the pending alarms
    ''' (HoleTempMeldungsliste). Clicking the first column header toggles it.
    ''' </summary>
    Private _tempModus As Boolean
    ''' <summary>
    ''' Sort code handed to the MeldeSystem list queries. Header clicks toggle it between 0 and 1 in
    ''' history mode and between 2 and 3 in pending mode. Clicking an item's first column in pending
    ''' mode toggles it between 0 and 4.
    ''' </summary>
    Private _sortOrder As Integer
    ''' <summary>
    ''' Grouping sub-state used arithmetically. OnClick increments it, any value above 1 wraps to
    ''' Aus, and GetIndex returns it directly as the colour index.
    ''' </summary>
    Private pr_FeldGruppierungModus As Systemfeld_FeldGruppierung_Modus
    ''' <summary>
    ''' Set True by GroupedTimerEdit_Tick when Edit mode was entered without a password check. The
    ''' next OnClick only clears it, so the release that ends the long press does not immediately
    ''' leave Edit mode.
    ''' </summary>
    Private GroupEditBeginFlag As Boolean
    Private pr_FeldGruppierungWriteMode As Integer
    ''' <summary>
    ''' Feldnummer values of the fields that belong to this field's group. It is loaded by
    ''' LoadGroupConfig, replaced and saved by GroupEdit_END, and read by other Systemfeld instances
    ''' in GroupEdit_InAktiv_zeigen. That is why the field is public.
    ''' </summary>
    Public listGrouped As New List(Of Integer)
    ''' <summary>
    ''' Long-press timer. ProcessDownEvent starts it with 2500 ms, ProcessUpEvent stops it, so only
    ''' an uninterrupted hold reaches GroupedTimerEdit_Tick.
    ''' </summary>
    Private WithEvents GroupedTimerEdit As New Timer
    ''' <summary>
    ''' Guard timer started with 3000 ms on entering Edit mode. Its tick clears
    ''' GroupedTimerEditFlag.
    ''' </summary>
    Private WithEvents GroupedTimerEditEnd As New Timer
    ''' <summary>
    ''' True from entering Edit mode until GroupedTimerEditEnd fires. While it is set, OnClick in
    ''' Edit mode returns without ending the edit.
    ''' </summary>
    Private GroupedTimerEditFlag As Boolean = False
    Private WithEvents _blinkTimer As Timer
    Private WithEvents _listView As ListView
    ''' <summary>
    ''' Case-insensitive substring filter for the alarm list. It is restored by loadKonfig, written
    ''' by saveKonfig, and shown in the third column header and in the field Text.
    ''' </summary>
    Private p_filter As String = ""

#End Region

#Region "Counstructor"
    Public Sub New()
        ' The blink timer starts disabled. Aktualisieren enables it only while
        ' Statusleiste.Blinken is set in Meldesystem mode.
        _blinkTimer = New Timer()
        _blinkTimer.Interval = 500
        _blinkTimer.Enabled = False

        ' The tick handler is attached with AddHandler, so Dispose removes this same handler
        ' before disposing the timer.
        AddHandler _blinkTimer.Tick, AddressOf blinkTimer_Tick

    End Sub

    ''' <summary>
    ''' Each owned resource is disposed and its field set to Nothing, so a second pass skips it.
    ''' MyBase.Dispose sits in Finally so the base cleanup runs even if one of these steps throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try

            If Not _bmpOff Is Nothing Then
                _bmpOff.Dispose()
                _bmpOff = Nothing
            End If

            If Not _screenBMP Is Nothing Then
                _screenBMP.Dispose()
                _screenBMP = Nothing
            End If

            If Not _blinkTimer Is Nothing Then
                RemoveHandler _blinkTimer.Tick, AddressOf Me.blinkTimer_Tick
                _blinkTimer.Dispose()
                _blinkTimer = Nothing
            End If

            If Not GroupedTimerEdit Is Nothing Then
                GroupedTimerEdit.Dispose()
            End If

            If Not GroupedTimerEditEnd Is Nothing Then
                GroupedTimerEditEnd.Dispose()
            End If

            If Not _smallImageList Is Nothing Then
                _smallImageList.Dispose()
                _smallImageList = Nothing
            End If

            ' The list handlers are removed before the ListView is disposed, so no activation or
            ' column event reaches this field during teardown.
            If Not _listView Is Nothing Then
                RemoveHandler _listView.ItemActivate, AddressOf ListViewItemActivated
                RemoveHandler _listView.ColumnClick, AddressOf ListViewColumnClicked
                _listView.Dispose()
                _listView = Nothing
            End If

        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

#Region "Properties"

    Public Property Mode() As Systemfeld_Modus

        Get
            Return _mode
        End Get

        Set(value As Systemfeld_Modus)
            _mode = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the value. Repaint and the global group flags are updated by the
    ''' callers (OnClick, GroupedTimerEdit_Tick, GroupEdit_DisableOther).
    ''' </summary>
    Public Property FeldGruppierungModus() As Systemfeld_FeldGruppierung_Modus
        Get
            Return pr_FeldGruppierungModus
        End Get

        Set(value As Systemfeld_FeldGruppierung_Modus)
            pr_FeldGruppierungModus = value
        End Set
    End Property

    Public Property DateTimeFormatString() As String
        Get
            Return _dateTimeFormatString
        End Get

        Set(value As String)
            _dateTimeFormatString = value
        End Set
    End Property

#End Region

#Region "Overrides"


    ''' <summary>
    ''' Flips the blink phase and repaints. The Meldesystem branch of OnPaint decides from
    ''' _blinkStatus which of the two looks to draw.
    ''' </summary>
    Private Sub blinkTimer_Tick(sender As Object, e As EventArgs)
        _blinkStatus = Not _blinkStatus
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' All down-handling is in ProcessDownEvent. Afterwards the inherited TouchDownHandled flag
        ' is cleared if it was set.
        ProcessDownEvent(e)
        If TouchDownHandled = True Then TouchDownHandled = False : Exit Sub
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' These two calls run here and again inside ProcessUpEvent.
        SetzeSystemEreignisMaustaste(e)

        ' Berechne IMPORT_VARIABLE für USEREVENT
        SetMouseUpStatus()

        ProcessUpEvent(e)
        If TouchDownHandled = True Then TouchDownHandled = False

        ' After ProcessUpEvent, a field that is not locked drops its pressed look and repaints.
        If Not isLocked() Then
            bMouseDown = False
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Prozessiert den MouseDown-Event.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ProcessDownEvent(e As System.Windows.Forms.MouseEventArgs)
        ' In grouping mode, while the group is Aktiv, pressing starts the long-press countdown.
        ' The Enabled check leaves a countdown that is already running untouched, so a repeated
        ' down event cannot restart it.
        If _mode = Systemfeld_Modus.FeldGruppierung Then
            If FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aktiv Then
                If GroupedTimerEdit.Enabled = False Then
                    'Starte Timer für den Wechsel in den Edit-Modus
                    GroupedTimerEdit.Interval = 2500
                    GroupedTimerEdit.Enabled = True
                End If
            End If
        End If

        ' Berechne IMPORT_VARIABLE für USEREVENT
        SetMouseDownStatus()

        ' Locked fields (see isLocked) never show the pressed state.
        If Not isLocked() Then
            bMouseDown = True
            Invalidate()
        End If

    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Releasing the button stops the long-press timer. A press shorter than 2.5 s therefore
        ' never enters Edit mode.
        If _mode = Systemfeld_Modus.FeldGruppierung Then
            'Timer für Gruppieren anhalten
            GroupedTimerEdit.Enabled = False
        End If

        Call SetzeSystemEreignisMaustaste(e)

        ' Berechne IMPORT_VARIABLE für USEREVENT
        SetMouseUpStatus()

        If Not isLocked() Then
            ' The click is recorded only when this field saw the matching down event; bMouseDown
            ' links press and release.
            If bMouseDown Then
                bMouseDown = False
                Invalidate()

                ' The click counts only if the release lies inside the client area and the field
                ' is enabled. Dragging off the field before releasing cancels it. Example: Width
                ' 80, release at X = 80, no click.
                If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height AndAlso IsEnabled() Then

                    ' A new argument object is built with zero clicks and zero wheel delta.
                    ' Aktualisieren later hands it to MyBase.OnClick.
                    _mouseEventArgs = New MouseEventArgs(e.Button, 0, e.X, e.Y, 0)
                    _callOnClick = True
                End If


            End If
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Locked fields ignore clicks entirely. Most branches follow the same pattern: check
        ' Authorized, log through SysLog, run the function, then mark this field as the current
        ' input field and report EingabeErfolgt.
        If Not isLocked() Then

            Dim nBild As Integer
            ' nBild stays 0 when no picture form is attached. It is only used for the SysLog
            ' entries.
            If Not fr Is Nothing Then nBild = fr.BildIndex

            Select Case _mode

                Case Systemfeld_Modus.DateTime
                    ' Do nothing on click

                Case Systemfeld_Modus.CALROZOInfo
                    If Authorized() Then
                        SysLog(2, "SysFunction CALROZO-Info", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                        ' The window opens at the field's position in its parent's coordinates
                        ' (Parent.Left + Left, Parent.Top + Top).
                        ShowCALROZOInfo(Parent.Left + Left, Parent.Top + Top)
                        If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                        EingabeErfolgt(Feldnummer)
                    End If

                Case Systemfeld_Modus.VKKInfo
                    If Authorized() Then
                        SysLog(2, "SysFunction VKK-Info", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                        ShowVKKInfo(Parent.Left + Left, Parent.Top + Top)
                        If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                        EingabeErfolgt(Feldnummer)
                    End If

                Case Systemfeld_Modus.Hardcopy

                Case Systemfeld_Modus.Meldesystem
                    ' This repeats the isLocked rule: with Projekt.Melde = 0 the alarm function is
                    ' unavailable.
                    If Projekt.Melde > 0 Then
                        If Authorized() Then
                            SysLog(2, "SysFunction Alarm-System", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                            ShowNotificationWindow(Parent.Left + Left, Parent.Top + Top)
                            If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                            EingabeErfolgt(Feldnummer)
                        End If
                    End If

                Case Systemfeld_Modus.Benutzerverwaltung

                    ' User administration depends only on Projekt.PasswortVerwaltung and does not
                    ' call Authorized.
                    If Projekt.PasswortVerwaltung > 0 Then
                        SysLog(2, "SysFunction User-Administration", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                        ShowUserAdministration()
                        If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                        EingabeErfolgt(Feldnummer)
                    End If

                Case Systemfeld_Modus.CleanScreen
                    If Authorized() Then
                        SysLog(2, "SysFunction CleanScreen", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                        CleanScreen()
                        If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                        EingabeErfolgt(Feldnummer)
                    End If

                Case Systemfeld_Modus.PVMonitor
                    ' Nothing happened in LOCK-Screens

                Case Systemfeld_Modus.Bildname
                    ' Nothing happened in LOCK-Screens

                Case Systemfeld_Modus.Analoguhr
                    ' Nothing happened in LOCK-Screens

                Case Systemfeld_Modus.Meldeliste
                    ' Nothing happened in LOCK-Screens

                Case Systemfeld_Modus.ScriptUpdate
                    If Authorized() Then
                        cScriptCALROZO.ScrUpdate()
                    End If

                Case Systemfeld_Modus.TextUpdate
                    If Authorized() Then
                        Try
                            ' Feldtexte.txt takes precedence, and TEXTA.txt is read with the older
                            ' loader only when it is missing. An exception anywhere in this Try
                            ' skips the remaining reload steps silently, but LoadLocale below
                            ' still runs.
                            If File.Exists(m_ProjectFolder & "Feldtexte.txt") Then
                                LoadFieldtext(m_ProjectFolder & "Feldtexte.txt")
                            ElseIf File.Exists(m_ProjectFolder & "TEXTA.txt") Then
                                LoadFieldtextOld(m_ProjectFolder & "TEXTA.txt")
                            Else
                                ' Nochnix geladen
                            End If
                            LoadGroupNames(m_ProjectFolder & "VDF_Gruppennamen.txt")
                            LoadGlobalNametext(m_ProjectFolder & "VDF_Globalnamen.txt")
                            LeseBildnamen()
                            If Projekt.Melde <> 0 Then
                                LeseMeldetexte()
                            End If
                        Catch ex As Exception

                        End Try
                        ' After the texts are reloaded, the language strings are applied and the
                        ' current picture is rebuilt so the new texts become visible.
                        LoadLocale(Projekt.AktuelleSprache)

                        Try
                            fr.BildErstellen(fr.BildIndex)
                        Catch ex As Exception

                        End Try

                    End If


                Case Systemfeld_Modus.WhitelistUpdate
                    If Authorized() Then
                        ' neu einlesen: die bisherige Liste gilt nicht mehr
                        WhiteList.ClearClients()
                        ' The client list is cleared first, so entries missing from the file no
                        ' longer apply.
                        Dim c As Integer = WhiteList.ReadClients(IO.Path.Combine(m_ProjectFolder, "Whitelist.CFG"))
                    End If

                Case Systemfeld_Modus.VDFUpdate
                    If Authorized() Then
                        ' Both arguments to ReLoad are -1.
                        cScriptVdf.ReLoad(-1, -1)
                    End If


                Case Systemfeld_Modus.FBUpdate
                    ' FB.XML neu lesen: Parameter, Timeout und Deactivated der geladenen Bausteine
                    If Authorized() Then
                        ModFB.Update_FB_Parameter()
                    End If

                Case Systemfeld_Modus.ProtUpdate
                    ' Die Protokollbilder werden neu aus FELDBnnn/FELDEnnn gelesen.
                    If Authorized() Then
                        SysLog(2, "SysFunction ProtUpdate", nBild, Feldnummer, Feldname, String.Empty, String.Empty, "")
                        fr.GetProtokollbilder()
                        EingabeErfolgt(Feldnummer)
                    End If

                Case Systemfeld_Modus.FeldGruppierung

                    If Authorized() Then
                        ' Grouping click state machine. In Edit with GroupEditBeginFlag set, the
                        ' click only clears the flag and stays in Edit. In Edit during the 3 s
                        ' guard, the click is ignored. Any other Edit click saves the group via
                        ' GroupEdit_END and then advances. Aus and Aktiv advance directly.
                        If FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Edit Then
                            If GroupEditBeginFlag Then
                                GroupEditBeginFlag = False
                                GroupedTimerEdit.Enabled = False
                                Exit Select
                            Else
                                GroupedTimerEdit.Enabled = False
                                If GroupedTimerEditFlag = True Then Exit Select
                                GroupEdit_END()

                            End If
                        End If
                        ' Advancing adds 1 to the enum and wraps any result above 1 to Aus. From
                        ' Aus the value 1 is reached, which the Case below treats as Aktiv; from
                        ' Aktiv the result 2 wraps back to Aus.
                        FeldGruppierungModus = CType(FeldGruppierungModus + 1, Systemfeld_FeldGruppierung_Modus)
                        If CInt(FeldGruppierungModus) > 1 Then FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aus
                        Select Case FeldGruppierungModus
                            ' Switching off clears the global group flags, then redraws the member
                            ' fields. Members still listed by another Aktiv group stay marked as
                            ' chosen.
                            Case Systemfeld_FeldGruppierung_Modus.Aus
                                glb_GroupEditMode = False
                                glb_GroupActiveMode = False
                                glb_GroupEditNR = 0
                                GroupedTimerEdit.Enabled = False
                                GroupEdit_InAktiv_zeigen()
                            Case Systemfeld_FeldGruppierung_Modus.Aktiv
                                glb_GroupEditMode = False
                                ' Eingaben an einem Feld der Gruppe gehen an alle (SetGroupListValues).
                                glb_GroupActiveMode = True
                                ' glb_GroupEditNR records which group field is active, so field
                                ' input can be applied to all its members.
                                glb_GroupEditNR = Feldnummer
                                GroupedTimerEdit.Enabled = False
                                GroupEdit_Aktiv_zeigen()

                        End Select
                    End If


                Case Systemfeld_Modus.FeldGruppierungRahmen
                    If Authorized() Then
                        ' Toggles the rectangle-selection grouping mode. Turning it off zeroes the
                        ' global rectangle and its drag flags, asks the picture to drop rectangle
                        ' grouping, then refreshes. Turning it on first forces every other
                        ' grouping field out of Edit and clears all group markings.
                        If GLB_GroupFieldsSimple Then
                            GLB_GroupFieldsSimple = False
                            GLB_GroupFieldsSimpleRect_FieldDown = False
                            GLB_GroupFieldsSimpleRect_FieldUp = False
                            GLB_GroupFieldsSimpleRect_FieldMove = False
                            GLB_GroupFieldsSimpleRect.Width = 0
                            GLB_GroupFieldsSimpleRect.Height = 0
                            fr.RectangleGroupOff()
                            cScriptCALROZO.RefreshPicture()

                        Else
                            GLB_GroupFieldsSimple = True
                            GroupEdit_DisableOther()
                            GLB_GroupFieldsSimpleRect_FieldDown = False
                            GLB_GroupFieldsSimpleRect_FieldUp = False
                            GLB_GroupFieldsSimpleRect_FieldMove = False
                            glb_GroupEditMode = False
                            GroupEdit_DisableOther()
                            GroupEdit_InAktiv_zeigen_ALL()
                        End If
                    End If

                ' Logging off depends only on Projekt.PasswortVerwaltung and does not call
                ' Authorized.
                Case Systemfeld_Modus.BenutzerAbmelden
                    If Projekt.PasswortVerwaltung > 0 Then
                        BenutzerVerwaltung.LogOff("")
                        If Not fr Is Nothing Then fr.AktuellesEingabeFeld = Feldnummer
                        EingabeErfolgt(Feldnummer)
                    End If

            End Select
        End If
    End Sub

    Public Property FeldGruppierungWriteMode As Integer
        Get
            Return pr_FeldGruppierungWriteMode
        End Get
        Set(value As Integer)
            If Not value = pr_FeldGruppierungWriteMode Then
                pr_FeldGruppierungWriteMode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Schalte Alle anderen Gruppen auf Aus
    ''' </summary>
    Private Sub GroupEdit_DisableOther()
        ' Only direct children of the picture form are scanned. Other grouping fields are matched
        ' by Feldnummer, and only those in Edit are set to Aus. Aktiv groups keep their state.
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                If TypeOf ctrl Is Systemfeld Then
                    If DirectCast(ctrl, CSteuerelement).Feldnummer <> Feldnummer Then
                        If DirectCast(ctrl, Systemfeld).Mode = Systemfeld_Modus.FeldGruppierung Then
                            If DirectCast(ctrl, Systemfeld).FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Edit Then
                                DirectCast(ctrl, Systemfeld).FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aus
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Schalte Rahmen auf Aus
    ''' </summary>
    Private Sub GroupEdit_DisableRahmen()
        ' The rectangle state is global, so one other field in FeldGruppierungRahmen mode is
        ' enough to reset it. The loop stops after the first match.
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                If TypeOf ctrl Is Systemfeld Then
                    If DirectCast(ctrl, CSteuerelement).Feldnummer <> Feldnummer Then
                        If DirectCast(ctrl, Systemfeld).Mode = Systemfeld_Modus.FeldGruppierungRahmen Then
                            GLB_GroupFieldsSimpleRect.Width = 0
                            GLB_GroupFieldsSimpleRect.Height = 0
                            GLB_GroupFieldsSimple = False
                            GLB_GroupFieldsSimpleRect_FieldDown = False
                            GLB_GroupFieldsSimpleRect_FieldUp = False
                            GLB_GroupFieldsSimpleRect_FieldMove = False
                            cScriptCALROZO.RefreshPicture()
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Setze bei allen Feldern die Gruppenanzeige zurück
    ''' </summary>
    Private Sub GroupEdit_InAktiv_zeigen_ALL()
        ' Clears the group markers on every CSteuerelement of the picture, including this field,
        ' and repaints each one.
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                DirectCast(ctrl, CSteuerelement).GroupMode_Choosen = False
                DirectCast(ctrl, CSteuerelement).GroupMode = 0
                DirectCast(ctrl, CSteuerelement).GroupMode_Rectangle = False
                DirectCast(ctrl, CSteuerelement).Invalidate()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Schalte Alle Felder in den Aktiv/Punkt/Frame modus falls Gruppen vergeben
    ''' </summary>
    Private Sub GroupEdit_InAktiv_zeigen()


        ' Each member of this group gets GroupMode set to this Feldnummer. GroupMode_Choosen is
        ' True only if another grouping field in Aktiv also lists it. Example: field 12 belongs to
        ' group 5 (switching off) and group 7 (Aktiv), so it stays chosen.
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                For i As Integer = 0 To listGrouped.Count - 1
                    If DirectCast(ctrl, CSteuerelement).Feldnummer = listGrouped(i) Then
                        Dim GM As Boolean = False
                        For Each ctrlsystem As Control In fr.Controls
                            If TypeOf ctrlsystem Is Systemfeld Then
                                If DirectCast(ctrlsystem, Systemfeld).Feldnummer <> Feldnummer Then
                                    If DirectCast(ctrlsystem, Systemfeld).Mode = Systemfeld_Modus.FeldGruppierung Then
                                        If DirectCast(ctrlsystem, Systemfeld).FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aktiv Then
                                            For ii As Integer = 0 To DirectCast(ctrlsystem, Systemfeld).listGrouped.Count - 1
                                                If DirectCast(ctrlsystem, Systemfeld).listGrouped(ii) = DirectCast(ctrl, CSteuerelement).Feldnummer Then
                                                    GM = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        ' One match in any other Aktiv group is enough, so the
                                        ' scan over the grouping fields ends here.
                                        If GM Then Exit For
                                    End If
                                End If
                            End If
                        Next
                        DirectCast(ctrl, CSteuerelement).GroupMode_Choosen = GM
                        DirectCast(ctrl, CSteuerelement).GroupMode = Feldnummer
                        DirectCast(ctrl, CSteuerelement).Invalidate()
                        Exit For
                    End If
                Next i
            End If
        Next
    End Sub


    ''' <summary>
    ''' Schalte Alle Felder welche in der Gruppe sind in den Aktiv modus
    ''' </summary>
    Private Sub GroupEdit_Aktiv_zeigen()

        ' Marks every current member of listGrouped as chosen under this group number and repaints
        ' it. Fields not in the list are left as they are.
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                For i As Integer = 0 To listGrouped.Count - 1
                    If DirectCast(ctrl, CSteuerelement).Feldnummer = listGrouped(i) Then
                        DirectCast(ctrl, CSteuerelement).GroupMode_Choosen = True
                        DirectCast(ctrl, CSteuerelement).GroupMode = Feldnummer
                        DirectCast(ctrl, CSteuerelement).Invalidate()
                        Exit For
                    End If
                Next i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Schalte Edit zuende und speichere die Gruppe
    ''' </summary>
    Private Sub GroupEdit_END()
        glb_GroupEditMode = False
        ' The old list is cleared and then replaced by the picture's current edit selection.
        ' SaveGroupConfig then writes the new membership to disk.
        listGrouped.Clear()
        listGrouped = fr.GetGroupEditList
        SaveGroupConfig()
        glb_GroupEditNR = 0
        Dim listEmpty As New List(Of Integer)
        ' An empty list is handed to the picture to end its group-edit selection.
        fr.SetGroupEditMode(listEmpty)
        listEmpty = Nothing
        For Each ctrl As Control In fr.Controls
            If TypeOf ctrl Is CSteuerelement Then
                Dim GMode As Boolean = False
                ' Select Case True picks the first matching type. Only fields of the listed input
                ' types are repainted to drop their edit markers.
                Select Case True
                    Case TypeOf ctrl Is CDezimal : GMode = True
                    Case TypeOf ctrl Is CAnalogbalken : GMode = True
                    Case TypeOf ctrl Is CSchalter : GMode = True
                    Case TypeOf ctrl Is CTaster : GMode = True
                    Case TypeOf ctrl Is CZeit : GMode = True
                    Case TypeOf ctrl Is CDatum : GMode = True
                    Case TypeOf ctrl Is cBitschalter : GMode = True

                End Select
                If GMode = True Then
                    DirectCast(ctrl, CSteuerelement).Invalidate()
                End If

            End If
        Next

    End Sub

    Private Sub ListViewItemActivated(ByVal sender As Object, ByVal e As EventArgs)

        Dim currentListItem As CListViewItem = Nothing
        Dim pdfFile As String = Nothing

        Try

            If Not _listView Is Nothing Then

                ' Activation is OneClick, so a single click on a row lands here. The clicked
                ' column is found from the mouse X against cumulative column widths.
                If _listView.Columns.Count < 4 Then Exit Sub

                If Not _listView.SelectedIndices Is Nothing AndAlso _
                   _listView.SelectedIndices.Count > 0 Then

                    currentListItem = CType(_listView.Items(_listView.SelectedIndices(0)), CListViewItem)
                    Dim xPos As Integer = _listView.PointToClient(Control.MousePosition).X
                    ' Example: widths 150, 40, 300, 30, 30 give boundaries 150, 190, 490, 520 and
                    ' 550. X = 500 opens the info file, X = 530 jumps to a picture, and X between
                    ' 150 and 489 does nothing.
                    Dim xMin1 As Integer = _listView.Columns(0).Width
                    Dim xMin2 As Integer = xMin1 + _listView.Columns(1).Width
                    Dim xMin3 As Integer = xMin2 + _listView.Columns(2).Width
                    Dim xMin4 As Integer = xMin3 + _listView.Columns(3).Width
                    Dim xMax As Integer = xMin4 + _listView.Columns(4).Width

                    If xPos < xMin1 AndAlso xPos < xMin3 Then ' _listView-Column 1 clicked
                        ' In the first column, pending mode toggles the sort between 0 and 4 and
                        ' refills. History mode sets the icon to index 0 and acknowledges the
                        ' alarm in the item's Tag if it is still unacknowledged.
                        If _tempModus Then
                            If _sortOrder = 0 Then _sortOrder = 4 Else _sortOrder = 0
                            FülleListe(_tempModus, p_filter)
                        Else
                            ' Setze den Quittverändert-Pfeil auf grün (0)
                            currentListItem.ImageIndex = 0
                            ' Quittiere die Meldung (explizit)
                            If Not MeldeSystem.IstQuittiert(CInt(currentListItem.Tag)) AndAlso _
                               Not _tempModus Then
                                MeldeSystem.QuittiereMeldung(CInt(currentListItem.Tag), True)
                                FülleListe(False, p_filter)
                            End If
                        End If

                    ElseIf xPos >= xMin3 AndAlso xPos < xMin4 Then ' _listView-Column 3 clicked

                        ' Gibt es eine _pdfFile?
                        If currentListItem.SubItems(3).Text = "?" Then
                            Dim _nr As Integer

                            ' Only rows that FülleListe marked with "?" reach here. The number in
                            ' the second sub-item forms a four-digit MSG name; for example 7 gives
                            ' MSG0007. Files are tried in the order .pdf, .htm, .html, .TXT.
                            If IntegerTryParse(currentListItem.SubItems(1).Text, _nr) Then
                                pdfFile = System.IO.Path.Combine(m_ProjectFolder, "MSG" & Format(_nr, "0000"))
                                If File.Exists(pdfFile & ".pdf") Then
                                    ShowPDFFile(pdfFile & ".pdf")
                                ElseIf File.Exists(pdfFile & ".htm") Then
                                    ShowHTMLFile(currentListItem.SubItems(2).Text, pdfFile & ".htm")
                                ElseIf File.Exists(pdfFile & ".html") Then
                                    ShowHTMLFile(currentListItem.SubItems(2).Text, pdfFile & ".html")
                                ElseIf File.Exists(pdfFile & ".TXT") Then
                                    ShowTextFile(currentListItem.SubItems(2).Text, pdfFile & ".TXT")
                                End If
                            End If

                        End If


                    ElseIf xPos >= xMin4 AndAlso xPos < xMax Then ' _listView-Column 4 clicked    

                        If currentListItem.SubItems(4).Text = "»" Then
                            Dim _nr As Integer
                            If IntegerTryParse(currentListItem.SubItems(1).Text, _nr) Then
                                Dim meldetext As String
                                ' The number is decremented before GetMeldetext. Outside hash mode
                                ' the text index is number * 3 + AktuelleSprache; for example
                                ' number 5 with language 1 gives 4 * 3 + 1 = 13.
                                If _nr > 0 Then _nr = _nr - 1

                                ' Getting information from alarmtext, and start pointer at requested alarm
                                Dim information As String = ""
                                If GlbMeldesystemHashmode Then
                                    meldetext = GetMeldetext(_nr, 0, True, information)
                                Else
                                    meldetext = GetMeldetext(_nr * 3 + Projekt.AktuelleSprache, 0, True, information)
                                End If


                                If information.Length > 0 Then
                                    ' Only an information text containing "Picture " triggers a
                                    ' picture jump.
                                    If InStr(1, information, "Picture ") <> 0 Then
                                        ' Jump to requested picture
                                        Dim buyinformation As String
                                        Dim blink As Boolean
                                        Dim picindex As Integer
                                        Dim FrageGr, fragePV, FrageAR As Integer
                                        Dim sN1, sN2, sN3 As String
                                        ' After "Picture " and the optional "BiB" (which sets
                                        ' blink) are removed, the rest is split on "|". The first
                                        ' piece is the picture index. Later pieces begin with the
                                        ' buyinformation marker plus GR, PV or AR (integers) or
                                        ' _1, _2 or _3 (strings). Example: "12|" then the marker
                                        ' and "GR2" gives picture 12 and FrageGr 2.
                                        information = information.Replace("Picture ", "")
                                        blink = False
                                        picindex = -1
                                        If InStr(1, information, "BiB") <> 0 Then
                                            information = information.Replace("BiB", "")
                                            blink = True
                                        End If
                                        Dim separator, fragement As String
                                        separator = "|"
                                        buyinformation = "Ì"
                                        Dim fragements() As String = Split(information, separator)
                                        Dim I As Integer
                                        ' A failing CInt stops the parsing. If the first piece was
                                        ' already read, the jump still happens with the keys
                                        ' parsed so far; otherwise picindex stays -1.
                                        Try
                                            If fragements.Length > 0 Then
                                                picindex = CInt(fragements(0))
                                                For I = 1 To fragements.Length - 1
                                                    fragement = fragements(I)
                                                    If Strings.Left(fragement, 3) = buyinformation & "GR" Then FrageGr = CInt(Strings.Right(fragement, fragement.Length - 3))
                                                    If Strings.Left(fragement, 3) = buyinformation & "PV" Then fragePV = CInt(Strings.Right(fragement, fragement.Length - 3))
                                                    If Strings.Left(fragement, 3) = buyinformation & "AR" Then FrageAR = CInt(Strings.Right(fragement, fragement.Length - 3))
                                                    If Strings.Left(fragement, 3) = buyinformation & "_1" Then sN1 = Strings.Right(fragement, fragement.Length - 3)
                                                    If Strings.Left(fragement, 3) = buyinformation & "_2" Then sN2 = Strings.Right(fragement, fragement.Length - 3)
                                                    If Strings.Left(fragement, 3) = buyinformation & "_3" Then sN3 = Strings.Right(fragement, fragement.Length - 3)
                                                Next I

                                            Else
                                                picindex = CInt(information)
                                            End If

                                        Catch ex As Exception

                                        End Try
                                        If picindex > -1 Then
                                            fr.BildWechselVorbereiten(picindex, blink, FrageGr, fragePV, FrageAR, sN1, sN2, sN3)
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    End If

                End If
            End If

        Catch
        Finally
            currentListItem = Nothing
            pdfFile = Nothing
        End Try

    End Sub

    Private Sub ListViewColumnClicked(ByVal sender As Object, ByVal e As ColumnClickEventArgs)

        Try
            ' Any header click first makes this field the current input field.
            fr.AktuellesEingabeFeld = Feldnummer
            EingabeErfolgt(Feldnummer)

            Select Case e.Column
                Case 0

                    ' The first header switches between history and pending alarms and always
                    ' restarts at sort order 0.
                    _tempModus = Not _tempModus
                    _sortOrder = 0
                    FülleListe(_tempModus, p_filter)
                Case 1
                    If Not _tempModus Then
                        ' In history mode, when a remote collective acknowledgment address is
                        ' configured (BitAnzahl > 0), a collective acknowledgment is triggered and
                        ' the list refilled. The 0/1 sort toggle afterwards takes effect on the
                        ' next refill.
                        If Projekt.MeldeFernSammelquittierung_PV.BitAnzahl > 0 Then

                            MeldeSystem.Sammelquittierung_Anstossen()

                            FülleListe(False, p_filter)

                        End If

                        If _sortOrder = 0 Then
                            _sortOrder = 1
                        Else
                            _sortOrder = 0
                        End If

                    Else
                        ' In pending mode the second header flips the sort between 3 and 2 and
                        ' refills at once.
                        If _sortOrder = 3 Then
                            _sortOrder = 2
                        Else
                            _sortOrder = 3
                        End If
                        FülleListe(_tempModus, p_filter)
                    End If


                Case 2, 3

                    ' The desktop anchor is moved to this field while the filter dialog is open
                    ' and restored afterwards. Cancelling the dialog keeps the previous filter.
                    Dim oldDesktopX As Integer = glb_DesktopX
                    Dim oldDesktopY As Integer = glb_DesktopY
                    glb_DesktopX = Left
                    glb_DesktopY = Top
                    If MouseUnsichtbar Then ShowCursor(0)
                    ' Open dialog
                    Dim frmAlpha1 As New frmAlpha(p_filter, 256)
                    frmAlpha1.Text = "Filter"
                    If frmAlpha1.ShowDialog = DialogResult.OK Then
                        p_filter = frmAlpha1.Zeichenfolge
                    End If
                    frmAlpha1.Dispose()
                    frmAlpha1 = Nothing
                    glb_DesktopX = oldDesktopX
                    glb_DesktopY = oldDesktopY
                    FülleListe(_tempModus, p_filter)
                    ' Any earlier "   Filter:" suffix is cut from Text before the new one is
                    ' appended. Example: "Alarme   Filter:pump" with the new filter "valve"
                    ' becomes "Alarme   Filter:valve"; an empty filter leaves "Alarme".
                    Dim filterPos As Integer = Me.Text.IndexOf("   " & "Filter:")
                    If filterPos >= 0 Then Me.Text = Me.Text.Substring(0, filterPos)
                    If p_filter.Length > 0 Then
                        Me.Text = Me.Text & "   " & "Filter:" & p_filter
                    End If


            End Select

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Column widths and the filter are saved whenever the list loses focus, as well as after each
    ''' refill in Aktualisieren.
    ''' </summary>
    Private Sub _listView_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _listView.LostFocus
        saveKonfig()
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim Attribs As ImageAttributes
        Dim Bmp As Bitmap
        Dim f As Font = Nothing
        Dim grfx As Graphics = Nothing

        Dim c As Integer
        Dim hdc As System.IntPtr
        Dim OldClip As IntPtr
        Dim r As Rectangle
        Dim Bild As AlphaImaging.IImage

        Dim iStunde, iMinute, iSekunde As Integer
        Dim PFontSize As Single
        Dim pdi As Double

        Dim P3Dmode As Integer
        Dim Pxposition, PYposition, Pxwidth, PYheight As Integer
        Dim PxwidthInnen, PYheightInnen As Integer
        Dim i As Integer
        Dim pen1 As Pen
        Dim iFarbe As Integer


        Dim iBildnummer As Integer
        Dim sBildname As String
        Dim PxpositionNN, PypositionNN As Integer

        Try

            ' No painting happens while Clear_Active is set or m_Aktualisieren is False. Every
            ' buffered branch follows the same order: match the buffer to ClientSize, draw the
            ' background, draw the content, draw the border and inactive overlay, then copy the
            ' buffer to the screen.
            If Clear_Active Then Exit Sub
            If m_Aktualisieren = False Then Exit Sub


            Select Case _mode

#Region "Datum/Zeit"
                Case Systemfeld_Modus.DateTime

                    ' The buffer is rebuilt only when the size changed. Example: growing from
                    ' 100x30 to 120x30 disposes the old bitmap and creates a 120x30 one.
                    If _bmpOff Is Nothing Then
                        _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Else
                        If _bmpOff.Width <> ClientSize.Width Or _bmpOff.Height <> ClientSize.Height Then
                            _bmpOff.Dispose()
                            _bmpOff = Nothing
                            _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                        End If
                    End If
                    'Create Graphics from _bmpOff
                    grfx = Graphics.FromImage(_bmpOff)
                    ' lade Hintergrundbild und Hintergrundfarbe
                    iFarbe = IndexSetzen(Vordergrundfarben)     'liest je nach Zustand die Farbe aus
                    BackColor = Hintergrundfarben(iFarbe)
                    ForeColor = Vordergrundfarben(iFarbe)
                    If Transparent AndAlso Not Hintergrundbild Is Nothing Then
                        ' The source rectangle uses Left, Top, Width, Height, so the part of
                        ' Hintergrundbild lying under the field is copied. This makes the field
                        ' look transparent against the picture background.
                        grfx.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                    Else
                        DrawEffect(Me, grfx)
                    End If
                    ' zeichne das Bild wenn Bit-Bildschalter
                    If AlsSymbol Then
                        ' Symbol fields always use the first symbol. With a 3D look it is inset by
                        ' 2 px. A Bitmap is scaled by GDI+; an IImage draws through the device
                        ' context, which must be released before grfx is used again.
                        iFarbe = 0
                        P3Dmode = 0
                        If Darstellung_3D Then P3Dmode = 2
                        Select Case True
                            Case TypeOf Symbole(iFarbe) Is Bitmap
                                Attribs = New ImageAttributes()
                                Bmp = CType(Symbole(iFarbe), Bitmap)
                                grfx.DrawImage(Bmp, New Rectangle(P3Dmode, P3Dmode, Width - 2 * P3Dmode, Height - 2 * P3Dmode), _
                                               0, 0, Bmp.Width, Bmp.Height, GraphicsUnit.Pixel, Attribs)
                                Bmp = Nothing

                            Case TypeOf Symbole(iFarbe) Is AlphaImaging.IImage

                                hdc = grfx.GetHdc()
                                r = New Rectangle(P3Dmode, P3Dmode, Width - P3Dmode, Height - P3Dmode)
                                Bild = CType(Symbole(iFarbe), AlphaImaging.IImage)
                                Bild.Draw(hdc, r, OldClip)
                                grfx.ReleaseHdc(hdc)
                        End Select
                    End If

                    ' text zeichnen
                    If Not _currentDateTimeString Is Nothing AndAlso _currentDateTimeString <> String.Empty Then

                        Dim x1, y1, textWidth, textHeight As Integer


                        If Darstellung_3D Then
                            x1 = 2 : y1 = 2 : textWidth = Me.Width - 4 : textHeight = Me.Height - 4
                        Else
                            x1 = 0 : y1 = 0 : textWidth = Me.Width : textHeight = Me.Height
                        End If

                        ' Rotated text is drawn with CFont.DrawTextExt at TextWinkel * 90 degrees
                        ' (TextWinkel 1 gives 90), using this control's window handle.
                        If TextWinkel > 0 Then
                            If Darstellung_3D Then
                                If Eingabefeld AndAlso Not bMouseDown Then
                                    Draw3DBorder(Me, grfx, 1)
                                Else
                                    Draw3DBorder(Me, grfx, 0)
                                End If
                            End If
                            If StatusAdresse.BitAnzahl > 0 Then
                                DrawInactive(grfx)
                            End If
                            e.Graphics.DrawImage(_bmpOff, 0, 0)
                            Dim h As IntPtr = IntPtr.Zero
                            h = GetHwnd(Me)
                            CFont.DrawTextExt(grfx, h, _currentDateTimeString, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, x1, y1, textWidth, textHeight, Ausrichtung)
                        Else
                            f = HoleSchriftart()
                            If f Is Nothing Then f = HoleErsatzSchriftart()
                            DrawStringWordWrapped(grfx, _currentDateTimeString, x1, y1, textWidth, textHeight, ForeColor, f, Ausrichtung)
                            If StatusAdresse.BitAnzahl > 0 Then
                                DrawInactive(grfx)
                            End If
                            e.Graphics.DrawImage(_bmpOff, 0, 0)
                        End If

                    End If

                    ' Finishes border, inactive overlay and screen copy for unrotated text or an
                    ' empty string. The rotated branch above already did this itself.
                    If TextWinkel = 0 OrElse _currentDateTimeString Is Nothing OrElse _currentDateTimeString = String.Empty Then

                        If Darstellung_3D Then
                            If Eingabefeld AndAlso Not bMouseDown Then
                                Draw3DBorder(Me, grfx, 1)
                            Else
                                Draw3DBorder(Me, grfx, 0)
                            End If
                        End If
                        If StatusAdresse.BitAnzahl > 0 Then
                            DrawInactive(grfx)
                        End If
                        e.Graphics.DrawImage(_bmpOff, 0, 0)
                    End If

#End Region

#Region "Analoguhr"
                Case Systemfeld_Modus.Analoguhr
                    If _bmpOff Is Nothing Then
                        _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Else
                        If _bmpOff.Width <> ClientSize.Width Or _bmpOff.Height <> ClientSize.Height Then
                            _bmpOff.Dispose()
                            _bmpOff = Nothing
                            _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                        End If
                    End If
                    'Create Graphics from _bmpOff
                    grfx = Graphics.FromImage(_bmpOff)

                    ' Feldumrandung ermitteln
                    If Darstellung_3D Then
                        ' The inner box is inset by 2 px on each side for the 3D border. Pxwidth
                        ' sets the dial radius.
                        Pxposition = 2 : PYposition = 2 : Pxwidth = Me.Width - 4 : PYheight = Me.Height - 4
                    Else
                        Pxposition = 0 : PYposition = 0 : Pxwidth = Me.Width : PYheight = Me.Height
                    End If

                    ' lade Hintergrundbild und Hintergrundfarbe
                    iFarbe = IndexSetzen(Vordergrundfarben)     'liest je nach Zustand die Farbe aus
                    BackColor = Hintergrundfarben(iFarbe)
                    ForeColor = Vordergrundfarben(iFarbe)
                    If Transparent AndAlso Not Hintergrundbild Is Nothing Then
                        grfx.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                    Else
                        DrawEffect(Me, grfx)
                    End If


                    ' zeichne das Analogezifferblatt
                    Dim RadiusAussen As Integer = CInt(Pxwidth / 2)
                    ' Radii derive from half the inner width. Example: width 100 without 3D gives
                    ' RadiusAussen 50, seconds 42, minutes 34 and hours 25.
                    Dim RadiusAussenS As Integer = CInt(RadiusAussen * 0.85)
                    Dim RadiusAussenM As Integer = CInt(RadiusAussen * 0.68)
                    Dim RadiusInnen As Integer = CInt(RadiusAussen * 0.5)
                    pen1 = New Pen(Color.Red, 2)

                    ' Height is forced equal to Width, so the dial stays square whatever size the
                    ' field was given.
                    Me.Height = Me.Width
                    pen1.Dispose()
                    pen1 = New Pen(ForeColor, 1)    ' was ist mit Hintergrundfarbe ?

                    ' zeichne die Zahlen

                    f = HoleSchriftart()
                    If f Is Nothing Then f = HoleErsatzSchriftart()
                    PFontSize = f.Size
                    ' Numerals are skipped for fonts under 6 pt. Each one sits at i * 30 degrees
                    ' clockwise from 12, shifted left by half its width. Example: i = 3, radius
                    ' 50, size 8 gives X = 42 + 50 - 4 = 88 and Y = 0 + 50 - 8 = 42.
                    If f.Size >= 6 Then
                        For i = 1 To 12
                            ' berechne die Position der Zahlen
                            pdi = i * Math.PI / 6
                            PxpositionNN = CInt(Math.Sin(pdi) * (RadiusAussen - PFontSize) + RadiusAussen - (i.ToString.Length * PFontSize / 2))
                            PypositionNN = CInt(Math.Cos(pdi + Math.PI) * (RadiusAussen - PFontSize) + RadiusAussen - PFontSize)
                            ' A transparent foreground colour suppresses the numerals.
                            If ForeColor = Color.Transparent Then
                                'Darstellung von Hintergrundtext unterdrücken
                            Else
                                Using br As New SolidBrush(ForeColor)
                                    grfx.DrawString(i.ToString, f, br, PxpositionNN, PypositionNN + PYposition + 1)
                                End Using
                            End If
                        Next
                    End If

                    ' Zeiger berechnen
                    iSekunde = Second(Now)
                    iMinute = Minute(Now)
                    iStunde = Hour(Now)

                    ' Stundenzeiger berechnen
                    pen1.Dispose()
                    ' Hour hand angle in degrees is (hour Mod 12) * 30 + minute / 2; 3:30 gives
                    ' 105. Each hand runs from a short tail opposite the tip (radius / 5) to the
                    ' tip. Using cos(a + pi) for the tip's Y puts 0 degrees at the top.
                    pen1 = New Pen(Hintergrundfarben(1), 6)
                    Pxposition = CInt(Math.Sin(((iStunde Mod 12) * 30 + iMinute / 2) * Math.PI / 180 + Math.PI) * RadiusInnen / 5 + RadiusAussen)
                    PYposition = CInt(Math.Cos(((iStunde Mod 12) * 30 + iMinute / 2) * Math.PI / 180) * RadiusInnen / 5 + RadiusAussen)
                    PxwidthInnen = CInt(Math.Sin(((iStunde Mod 12) * 30 + iMinute / 2) * Math.PI / 180) * RadiusInnen + RadiusAussen)
                    PyheightInnen = CInt(Math.Cos(((iStunde Mod 12) * 30 + iMinute / 2) * Math.PI / 180 + Math.PI) * RadiusInnen + RadiusAussen)
                    grfx.DrawLine(pen1, Pxposition, PYposition, PxwidthInnen, PyheightInnen)
                    ' Minutenzeiger berechnen
                    pen1.Dispose()
                    ' Minute angle is minute * 6 plus second * 0.1 degrees; 10 min 30 s gives 63.
                    ' Hand colours come from fixed slots of the colour arrays, not from the state
                    ' index.
                    pen1 = New Pen(Vordergrundfarben(1), 4)
                    Pxposition = CInt(Math.Sin(iMinute * Math.PI / 30 + iSekunde * Math.PI / 1800 + Math.PI) * RadiusAussenM / 5 + RadiusAussen)
                    PYposition = CInt(Math.Cos(iMinute * Math.PI / 30 + iSekunde * Math.PI / 1800) * RadiusAussenM / 5 + RadiusAussen)
                    PxwidthInnen = CInt(Math.Sin(iMinute * Math.PI / 30 + iSekunde * Math.PI / 1800) * RadiusAussenM + RadiusAussen)
                    PyheightInnen = CInt(Math.Cos(iMinute * Math.PI / 30 + iSekunde * Math.PI / 1800 + Math.PI) * RadiusAussenM + RadiusAussen)
                    grfx.DrawLine(pen1, Pxposition, PYposition, PxwidthInnen, PyheightInnen)
                    ' Sekundenzeiger berechnen
                    pen1.Dispose()
                    pen1 = New Pen(Hintergrundfarben(2), 2)
                    ' The second hand moves 6 degrees per second, and its length is 85 % of the
                    ' dial radius.
                    Pxposition = CInt(Math.Sin(iSekunde * Math.PI / 30 + Math.PI) * RadiusAussenS / 5 + RadiusAussen)
                    PYposition = CInt(Math.Cos(iSekunde * Math.PI / 30) * RadiusAussenS / 5 + RadiusAussen)
                    PxwidthInnen = CInt(Math.Sin(iSekunde * Math.PI / 30) * RadiusAussenS + RadiusAussen)
                    PyheightInnen = CInt(Math.Cos(iSekunde * Math.PI / 30 + Math.PI) * RadiusAussenS + RadiusAussen)
                    grfx.DrawLine(pen1, Pxposition, PYposition, PxwidthInnen, PyheightInnen)
                    pen1.Dispose()
                    ' Aufsetzrahmen beziehungsweise Feldumrandung zeichnen wenn gewünscht
                    If Darstellung_3D Then
                        Draw3DBorder(Me, grfx, 0)
                    End If


                    ' Prüfe ob das Feld inaktiv ist ( siehe Statusadresseneigenschaft)
                    If StatusAdresse.BitAnzahl > 0 Then
                        DrawInactive(grfx)
                    End If
                    ' Zeichne _bmpOff in PaintEventArgs.
                    e.Graphics.DrawImage(_bmpOff, 0, 0)
#End Region

#Region "Meldesystem"
                Case Systemfeld_Modus.Meldesystem
                    ' Only the on-phase paints this field's own background, border, inactive
                    ' overlay and input frame. The off-phase, and the steady state after blinking
                    ' stops (phase reset to False), show the base-class look.
                    If _blinkStatus Then
                        If _bmpOff Is Nothing Then
                            _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                        Else
                            If _bmpOff.Width <> ClientSize.Width Or _bmpOff.Height <> ClientSize.Height Then
                                _bmpOff.Dispose()
                                _bmpOff = Nothing
                                _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                            End If
                        End If
                        'Create Graphics from _bmpOff
                        grfx = Graphics.FromImage(_bmpOff)

                        ' lade Hintergrundbild und Hintergrundfarbe
                        c = IndexSetzen(Vordergrundfarben)     'liest je nach Zustand die Farbe aus
                        If Transparent AndAlso Not Hintergrundbild Is Nothing Then
                            grfx.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                        Else
                            DrawEffect(Me, grfx)
                        End If

                        ' zeichne Rahmen
                        If Darstellung_3D Then
                            If Eingabefeld AndAlso Not bMouseDown Then
                                Draw3DBorder(Me, grfx, 1)
                            Else
                                Draw3DBorder(Me, grfx, 0)
                            End If
                        End If

                        ' Prüfe ob das Feld inaktiv ist ( siehe Statusadresseneigenschaft)
                        If StatusAdresse.BitAnzahl > 0 Then
                            DrawInactive(grfx)
                        End If

                        If Me.IsCurrentInputField AndAlso Not bMouseDown Then
                            DrawInputFrame(grfx, Me.Width, Me.Height)
                        End If

                        e.Graphics.DrawImage(_bmpOff, 0, 0)


                    Else
                        MyBase.OnPaint(e)
                    End If

#End Region

#Region "Bildname"
                Case Systemfeld_Modus.Bildname
                    ' The picture name is looked up in htBN under BildIndex - 1. A missing key
                    ' leaves only background and border.
                    iBildnummer = fr.BildIndex - 1
                    sBildname = Nothing
                    If Not htBN Is Nothing AndAlso htBN.Contains(iBildnummer) Then
                        sBildname = CStr(htBN(iBildnummer))
                    End If
                    If _bmpOff Is Nothing Then
                        _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                    Else
                        If _bmpOff.Width <> ClientSize.Width Or _bmpOff.Height <> ClientSize.Height Then
                            _bmpOff.Dispose()
                            _bmpOff = Nothing
                            _bmpOff = New Bitmap(ClientSize.Width, ClientSize.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
                        End If
                    End If
                    'Create Graphics from _bmpOff
                    grfx = Graphics.FromImage(_bmpOff)


                    ' lade Hintergrundbild und Hintergrundfarbe
                    iFarbe = IndexSetzen(Vordergrundfarben)     'liest je nach Zustand die Farbe aus
                    BackColor = Hintergrundfarben(iFarbe)
                    ForeColor = Vordergrundfarben(iFarbe)
                    If Transparent AndAlso Not Hintergrundbild Is Nothing Then
                        grfx.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                    Else
                        DrawEffect(Me, grfx)
                    End If

                    ' text zeichnen
                    If Not sBildname Is Nothing AndAlso sBildname <> String.Empty Then

                        Dim x1, y1, textWidth, textHeight As Integer


                        If Darstellung_3D Then
                            x1 = 2 : y1 = 2 : textWidth = Me.Width - 4 : textHeight = Me.Height - 4
                        Else
                            x1 = 0 : y1 = 0 : textWidth = Me.Width : textHeight = Me.Height
                        End If

                        If TextWinkel > 0 Then
                            If Darstellung_3D Then
                                If Eingabefeld AndAlso Not bMouseDown Then
                                    Draw3DBorder(Me, grfx, 1)
                                Else
                                    Draw3DBorder(Me, grfx, 0)
                                End If
                            End If
                            If StatusAdresse.BitAnzahl > 0 Then
                                DrawInactive(grfx)
                            End If
                            e.Graphics.DrawImage(_bmpOff, 0, 0)

                            Dim h As IntPtr = IntPtr.Zero
                            h = GetHwnd(Me)
                            CFont.DrawTextExt(grfx, h, sBildname, GetFontName, GetFontSize, GetFontStyle, GetForeColor, TextWinkel * 90, x1, y1, textWidth, textHeight, Ausrichtung)
                        Else
                            f = HoleSchriftart()
                            If f Is Nothing Then f = HoleErsatzSchriftart()
                            DrawStringWordWrapped(grfx, sBildname, x1, y1, textWidth, textHeight, ForeColor, f, Ausrichtung)
                        End If


                    End If

                    If TextWinkel = 0 OrElse sBildname Is Nothing OrElse sBildname = String.Empty Then

                        If Darstellung_3D Then
                            If Eingabefeld AndAlso Not bMouseDown Then
                                Draw3DBorder(Me, grfx, 1)
                            Else
                                Draw3DBorder(Me, grfx, 0)
                            End If
                        End If
                        If StatusAdresse.BitAnzahl > 0 Then
                            DrawInactive(grfx)
                        End If
                        e.Graphics.DrawImage(_bmpOff, 0, 0)
                    End If

#End Region

#Region "Meldeliste"
                Case Systemfeld_Modus.Meldeliste
                    ' Only the background and border are painted here; the child ListView draws
                    ' the alarms.
                    e.Graphics.Clear(System.Drawing.SystemColors.Control)
                    If Darstellung_3D Then Draw3DBorder(Me, e.Graphics, 0)


#End Region

#Region "Default"

                Case Else
                    MyBase.OnPaint(e)

#End Region

            End Select

        Catch ex As Exception
            Dim s As String
            s = ex.ToString()
            s = s
        Finally
            ' Font and Graphics obtained during this paint are released even if drawing throws.
            ' Exceptions are not rethrown.
            If Not f Is Nothing Then f.Dispose() : f = Nothing
            If Not grfx Is Nothing Then grfx.Dispose() : grfx = Nothing
        End Try



    End Sub

    Public Overrides Sub Aktualisieren()

        Dim st As String
        Dim isMeldeGrau As Boolean
        Dim redraw_Melde As Boolean

        ' Nothing runs during BinAmLayerAktualisieren.
        If BinAmLayerAktualisieren Then Exit Sub
        Try

            If _callOnClick Then
                ' The stored click fires only once no mouse button is pressed at all, so the
                ' release has fully completed.
                If Control.MouseButtons = MouseButtons.None Then
                    _callOnClick = False

                    MyBase.OnClick(_mouseEventArgs)
                End If
            End If
            Select Case _mode

#Region "Datum/Zeit"
                Case Systemfeld_Modus.DateTime
                    st = String.Empty
                    Try
                        st = System.DateTime.Now.ToString(_dateTimeFormatString)
                    Catch
                        st = String.Empty
                    End Try
                    ' The text is regenerated on every poll, but a repaint happens only when it
                    ' changes. With format "HH:mm" that is once a minute.
                    If String.Compare(st, _currentDateTimeString, True) <> 0 Then
                        _currentDateTimeString = st
                        Me.Invalidate()
                    End If
                    st = Nothing
#End Region
#Region "Analoguhr"

                Case Systemfeld_Modus.Analoguhr
                    ' A Static local in an instance method keeps one value per instance.
                    ' Repainting therefore happens once each time the second changes.
                    Static statValue As Integer = 0
                    If System.DateTime.Now.Second <> statValue Then
                        statValue = System.DateTime.Now.Second
                        _currentDateTimeString = _dateTimeFormatString.ToLower
                        Me.Invalidate()
                    End If

#End Region

#Region "VKK-Info"

                Case Systemfeld_Modus.VKKInfo

                    If Not fr Is Nothing Then
                        If Not fr.Statusleiste Is Nothing Then
                            ' Error and online state are compared with the cached copies, and
                            ' either change triggers one repaint. GetIndex turns them into the
                            ' colour index.
                            Dim newError As Boolean = fr.Statusleiste.FehlerStehtAn
                            Dim newOnline As Boolean = fr.Statusleiste.Online
                            Dim redraw_vkk As Boolean = False
                            If newError <> _vkkError Then
                                _vkkError = newError
                                redraw_vkk = True
                            End If
                            If newOnline <> _online Then
                                _online = newOnline
                                redraw_vkk = True
                            End If
                            If redraw_vkk Then
                                Me.Invalidate()
                            End If

                        End If
                    End If
#End Region

#Region "Meldesystem"

                Case Systemfeld_Modus.Meldesystem
                    If Not fr Is Nothing Then
                        If Not fr.Statusleiste Is Nothing Then
                            isMeldeGrau = fr.Statusleiste.Grau
                            redraw_Melde = False
                            ' The blink timer follows Statusleiste.Blinken. Stopping it resets the
                            ' phase to False so the field settles on the base look. Together with
                            ' a change of Grau this causes at most one repaint per poll.
                            If fr.Statusleiste.Blinken Then
                                If _blinkTimer.Enabled = False Then
                                    _blinkTimer.Enabled = True
                                    redraw_Melde = True
                                End If
                            Else
                                If _blinkTimer.Enabled = True Then
                                    _blinkTimer.Enabled = False
                                    _blinkStatus = False
                                    redraw_Melde = True
                                End If
                            End If
                            If isMeldeGrau <> _meldeGrau Then
                                _meldeGrau = isMeldeGrau
                                redraw_Melde = True
                            End If
                            If redraw_Melde Then
                                Me.Invalidate()
                            End If
                        End If
                    End If


#End Region

#Region "Meldeliste"

                Case Systemfeld_Modus.Meldeliste
                    ' A newer alarm change refills the list and saves its layout. Otherwise the
                    ' list is created on the first poll.
                    If MeldeSystem.lastChange > _lastUpdate Then
                        _lastUpdate = MeldeSystem.lastChange
                        FülleListe(False, p_filter)
                        saveKonfig()
                    ElseIf Not _listViewInitialized Then
                        _listViewInitialized = True
                        initListview()
                    End If

#End Region

            End Select
        Catch ex As Exception
            Dim s As String
            s = ex.ToString()
            s = s
        End Try

    End Sub

#End Region

#Region "Functions"

    Private Sub initListview()
        Dim ChID As ColumnHeader = Nothing
        Dim ChI As ColumnHeader = Nothing
        Dim ChB As ColumnHeader = Nothing
        Dim ChBe As ColumnHeader = Nothing
        Dim Chl As ColumnHeader = Nothing
        Dim txt As String


        Try

            ' fill image list
            _smallImageList = New ImageList()
            With _smallImageList
                ' Four 32x32 icons are added in fixed order. Indexes 0 to 3 match the Quittiert
                ' values that FülleListe maps to ImageIndex. Each icon comes from Symbole(n), as
                ' Image or converted IImage, else from a built-in resource.
                .ImageSize = New Size(32, 32)

                If Not Symbole(0) Is Nothing AndAlso TypeOf Symbole(0) Is Image Then
                    .Images.Add(CType(Symbole(0), Image))
                ElseIf Not Symbole(0) Is Nothing AndAlso TypeOf Symbole(0) Is AlphaImaging.IImage Then
                    .Images.Add(AlphaImaging.IImageToImage(CType(Symbole(0), AlphaImaging.IImage)))
                Else
                    .Images.Add(CType(GetImageFromResource("SYSTEM_danger_1_0.PNG"), Image))
                End If

                If Not Symbole(1) Is Nothing AndAlso TypeOf Symbole(1) Is Image Then
                    .Images.Add(CType(Symbole(1), Image))
                ElseIf Not Symbole(1) Is Nothing AndAlso TypeOf Symbole(1) Is AlphaImaging.IImage Then
                    .Images.Add(AlphaImaging.IImageToImage(CType(Symbole(1), AlphaImaging.IImage)))
                Else
                    .Images.Add(CType(GetImageFromResource("SYSTEM_danger_1_1.PNG"), Image))
                End If

                If Not Symbole(2) Is Nothing AndAlso TypeOf Symbole(2) Is Image Then
                    .Images.Add(CType(Symbole(2), Image))
                ElseIf Not Symbole(2) Is Nothing AndAlso TypeOf Symbole(2) Is AlphaImaging.IImage Then
                    .Images.Add(AlphaImaging.IImageToImage(CType(Symbole(2), AlphaImaging.IImage)))
                Else
                    .Images.Add(CType(GetImageFromResource("SYSTEM_danger_4_0.PNG"), Image))
                End If

                If Not Symbole(3) Is Nothing AndAlso TypeOf Symbole(3) Is Image Then
                    .Images.Add(CType(Symbole(3), Image))
                ElseIf Not Symbole(3) Is Nothing AndAlso TypeOf Symbole(3) Is AlphaImaging.IImage Then
                    .Images.Add(AlphaImaging.IImageToImage(CType(Symbole(3), AlphaImaging.IImage)))
                Else
                    .Images.Add(CType(GetImageFromResource("SYSTEM_danger_5_0.PNG"), Image))
                End If
            End With

            ChID = New ColumnHeader
            ChI = New ColumnHeader
            ChB = New ColumnHeader
            ChBe = New ColumnHeader
            Chl = New ColumnHeader

            ' Spaltenfeld 1
            ChID.Text = sLocale(16)
            ' Spaltenfeld 2
            ChI.Text = "SQ"
            ' Spaltenfeld 3
            ChB.Text = sLocale(19)
            ' Spaltenfeld 4
            ChBe.Text = "*"
            ' Default headers are set first. Field texts in language AktuelleSprache + 1 replace
            ' them when non-empty, using entries 0, 2, 3 and 4. Entry 1 is applied by FülleListe
            ' for the first column in history mode.
            Chl.Text = "»"

            ' get names for fields:
            ' show now field texts

            ' Spaltenfeld 1
            If iFeldtexte(0) > 0 Then
                txt = GetFieldtext(iFeldtexte(0), Projekt.AktuelleSprache + 1)
                If Not txt Is Nothing AndAlso txt <> String.Empty Then
                    ChID.Text = txt
                End If
            End If

            ' Spaltenfeld 2
            If iFeldtexte(2) > 0 Then
                txt = GetFieldtext(iFeldtexte(2), Projekt.AktuelleSprache + 1)
                If Not txt Is Nothing AndAlso txt <> String.Empty Then
                    ChI.Text = txt
                End If
            End If

            ' Spaltenfeld 3
            If iFeldtexte(3) > 0 Then
                txt = GetFieldtext(iFeldtexte(3), Projekt.AktuelleSprache + 1)
                If Not txt Is Nothing AndAlso txt <> String.Empty Then
                    ChB.Text = txt
                End If
            End If

            If iFeldtexte(4) > 0 Then
                txt = GetFieldtext(iFeldtexte(4), Projekt.AktuelleSprache + 1)
                If Not txt Is Nothing AndAlso txt <> String.Empty Then
                    ChBe.Text = txt
                End If
            End If


            ' _listView
            _listView = New ListView()
            With _listView
                .View = View.Details
                .FullRowSelect = True
                .Activation = ItemActivation.OneClick
                .SmallImageList = _smallImageList

                ' Position und Größe der _listView
                .Font = HoleSchriftart()
                ' The list fills the field, inset by 2 px when the 3D border is drawn.
                If Darstellung_3D Then
                    .Left = 2 : .Top = 2 : .Width = Me.Width - 4 : .Height = Me.Height - 4
                Else
                    .Left = 0 : .Top = 0 : .Width = Me.Width : .Height = Me.Height
                End If

                ' add columns
                .Columns.Add(ChID)
                .Columns.Add(ChI)
                .Columns.Add(ChB)
                .Columns.Add(ChBe)
                .Columns.Add(Chl)
                ' loadKonfig runs after all five columns exist, because it sets widths by column
                ' index and skips lists with fewer than four. It also restores p_filter.
                loadKonfig()

                ' attach listeners
                AddHandler .ItemActivate, AddressOf ListViewItemActivated
                AddHandler .ColumnClick, AddressOf ListViewColumnClicked

            End With
            Controls.Add(_listView)

        Catch
        Finally
            ChID = Nothing
            ChI = Nothing
            ChB = Nothing
            ChBe = Nothing
            txt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Both overloads ignore the array and take the colour index from GetIndex.
    ''' </summary>
    Protected Overrides Function IndexSetzen(arr As System.Array) As Short
        Return GetIndex()
    End Function

    Protected Overrides Function IndexSetzen(arr As System.Array, dimension As Integer) As Short
        Return GetIndex()
    End Function

    Private Function GetIndex() As Short

        ' Locked fields always use colour index 1, whatever their mode.
        If isLocked() Then
            Return 1
        End If

        Select Case _mode
            Case Systemfeld_Modus.VKKInfo
                ' Without MN2, VKKInfo always uses index 2. Otherwise an error gives 1, online
                ' gives 0, and offline gives 2.
                If MN2 Then
                    If _vkkError Then
                        Return 1
                    ElseIf _online Then
                        Return 0
                    Else
                        Return 2
                    End If
                Else
                    Return 2
                End If
            Case Systemfeld_Modus.Meldesystem
                If _meldeGrau Then
                    Return 1
                Else
                    Return 0
                End If
            ' The grouping sub-state value is the colour index, so each state shows its own
            ' colours.
            Case Systemfeld_Modus.FeldGruppierung
                Return CType(FeldGruppierungModus, Short)

            Case Systemfeld_Modus.FeldGruppierungRahmen
                If GLB_GroupFieldsSimple Then
                    Return 1
                Else
                    Return 0
                End If


            Case Else
                Return 0
        End Select
    End Function

    Private Function Authorized() As Boolean
        Try
            ' Permission is checked through fr.BerechtigungVorhanden(Passwort) only when password
            ' management is 1 and this field has Passwort > 0. Otherwise the function returns
            ' True.
            If Projekt.PasswortVerwaltung = 1 AndAlso Passwort > 0 Then
                If Not fr Is Nothing Then
                    Return fr.BerechtigungVorhanden(Passwort)
                End If
            Else
                Return True
            End If
        Catch
        End Try

        Return True
    End Function

    Private Sub ShowCALROZOInfo(x1 As Integer, y1 As Integer)
        Dim f1 As frmVerInfo = Nothing
        Try
            ' Show CALROZO Info-Window
            f1 = New frmVerInfo
            Dim w As Integer = f1.Width
            Dim h As Integer = f1.Height
            ' The window size is passed to Adjust_window_to_Screen together with the field
            ' position before the location is set. The dialog is modal and disposed in Finally.
            Adjust_window_to_Screen(x1, y1, w, h)
            f1.Location = New Point(x1, y1)

            f1.ShowDialog()
        Catch
        Finally
            If Not f1 Is Nothing Then
                f1.Dispose()
                f1 = Nothing
            End If
        End Try


    End Sub

    Private Sub ShowVKKInfo(x1 As Integer, y1 As Integer)
        Try
            ' glbOnlineStatusFensterDa allows only one status window. Before showing it, the
            ' error-latch flag is set and the error flags of the status bar and of every channel 0
            ' to MaxKanäle are cleared.
            If Not glbOnlineStatusFensterDa Then
                glbOnlineStatusFensterDa = True
                FehlerStehtAnVeriegelung = True
                If Not fr.Statusleiste Is Nothing Then
                    fr.Statusleiste.FehlerStehtAn = False
                End If

                Dim f1 As New frmOnlineStatus
                Dim w, h As Integer

                For iKanal As Integer = 0 To MaxKanäle
                    Kanal_Info(iKanal).FehlerStehtAn = False
                Next

                ' The window is shown non-modally first and positioned afterwards. The channel
                ' error flags are cleared again once it is open.
                f1.Show()

                w = f1.Width : h = f1.Height
                Adjust_window_to_Screen(x1, y1, w, h)
                f1.Location = New Point(x1, y1)
                f1.BringToFront()

                For iKanal As Integer = 0 To MaxKanäle
                    Kanal_Info(iKanal).FehlerStehtAn = False
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub ShowNotificationWindow(x1 As Integer, y1 As Integer)
        Try

            ' 1. Es gibt momentan keine unquittierten Meldungen   und
            ' 2. Ein Ordnername ist definiert    
            ' 3. Report vorhanden
            If MeldeSystem.AnzahlTempMeldungen() = 0 AndAlso _
               Projekt.Meldeordner.Trim <> "" _
                AndAlso Projekt.MeldeProtoDatei <> 0 Then

                ' The report window opens only when no alarm is pending, a report folder is named
                ' and an alarm protocol file is configured. Otherwise the alarm list window is
                ' shown.
                Try

                    ' DBREPORT_Verriegelung blocks a second report window; it is cleared when the
                    ' window closes or when none is opened.
                    If fr.DBREPORT_Verriegelung = True Then
                        Exit Sub
                    End If

                    ' DBREPORT_Verriegelung allows only one report window. It is reset when the
                    ' window closes, when the folder holds no files, or when opening fails, for
                    ' example because GetFiles throws on a missing folder.
                    fr.DBREPORT_Verriegelung = True

                    Dim _files As String()
                    _files = System.IO.Directory.GetFiles(Projekt.Meldeordner)

                    If Not _files Is Nothing AndAlso _
                       _files.Length > 0 Then

                        ' Zeige oder aktualisiere Report-Fenster
                        Dim f As New FrmTxtReport
                        Dim cw As Integer = f.Width
                        Dim ch As Integer = f.Height
                        Adjust_window_to_Screen(x1, y1, cw, ch)
                        f.Location = New Point(x1, y1)
                        f.Ordner = Projekt.Meldeordner
                        f.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.Meldeprotokoll
                        f.Go()
                        AddHandler f.FormClosed, Sub() fr.DBREPORT_Verriegelung = False
                        f.Show()
                    Else
                        fr.DBREPORT_Verriegelung = False
                    End If
                Catch
                    fr.DBREPORT_Verriegelung = False
                End Try

            Else
                ' The alarm list window is kept as a single instance. A second click brings the
                ' existing one to the front.
                If Not glbMeldeListeFensterOffen Then
                    glbMeldeListeFensterOffen = True
                    Dim f1 As New frmMeldungsliste
                    glbfrmMeldungsliste = f1
                    f1.Show()

                    Dim w As Integer = f1.Width
                    Dim h As Integer = f1.Height
                    Adjust_window_to_Screen(x1, y1, w, h)
                    f1.Location = New Point(x1, y1)
                Else
                    Try
                        If Not glbfrmMeldungsliste Is Nothing Then
                            glbfrmMeldungsliste.BringToFront()
                            glbfrmMeldungsliste.Show()
                        End If
                    Catch
                    End Try

                End If

            End If

        Catch
        End Try
    End Sub


    Public Sub LoadGroupConfig()
        Try
            Dim fileName As String = ""
            ' File name pattern is GR_PIC_, the three-digit picture index, an underscore,
            ' Feldnummer and .BIN. Example: picture 7, field 42 gives GR_PIC_007_42.BIN.
            ' m_ProjectFolder is concatenated directly, so it must end with a path separator.
            fileName = m_ProjectFolder & "GR_PIC_" & fr.m_iBildIndex.ToString("D3") & "_" & Feldnummer.ToString & ".BIN"
            ' The current list is kept when no file exists, and cleared only when one is found.
            If File.Exists(fileName) Then
                listGrouped.Clear()
                Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                If fs.Length > 1 Then
                    Dim byte_buffer(CInt(fs.Length - 1)) As Byte
                    fs.Read(byte_buffer, 0, CInt(fs.Length))

                    ' Each entry takes two bytes, reassembled with B2I. Example: a 6-byte file
                    ' yields three field numbers.
                    For i As Integer = 0 To byte_buffer.Length - 1 Step 2
                        Dim entry As Integer = B2I(byte_buffer(i), byte_buffer(i + 1))
                        listGrouped.Add(entry)
                    Next


                End If
                fs.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SaveGroupConfig()
        Try
            Dim fileName As String = ""
            fileName = m_ProjectFolder & "GR_PIC_" & fr.m_iBildIndex.ToString("D3") & "_" & Feldnummer.ToString & ".BIN"

            Try
                ' The old file is deleted first, so an empty group leaves no file behind.
                If File.Exists(fileName) Then
                    File.Delete(fileName)
                End If
            Catch ex As Exception

            End Try


            If Not listGrouped Is Nothing AndAlso listGrouped.Count > 0 Then

                Using fs As New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Write)
                For c As Integer = 0 To listGrouped.Count - 1
                    Dim entry As Integer = listGrouped(c)
                    ' Only the first two bytes of each Integer are written, which LoadGroupConfig
                    ' reads back with B2I. Only field numbers 0 to 65535 round-trip; on a
                    ' little-endian machine 300 is stored as 2C 01.
                    Dim byte_buffer() As Byte = BitConverter.GetBytes(entry)
                    fs.Write(byte_buffer, 0, 2)
                Next
                fs.Close()
                End Using
            Else
                If File.Exists(fileName) Then
                    File.Delete(fileName)
                End If

            End If

        Catch ex As Exception
            ' Write errors are reported through DebugMeldung and not rethrown.
            DebugMeldung("Error writing group file: " & ex.Message, 0)
        End Try
    End Sub

    Private Sub ShowUserAdministration()
        Try
            If Not fr Is Nothing Then
                fr.OnBenutzerClick()
            End If

        Catch
        End Try
    End Sub

    Private Sub CleanScreen()
        Dim f As frmCleanScreen
        ' The screen-clean dialog runs for 30 seconds by default. A configured PV address
        ' (BitAnzahl > 0) supplies the duration instead.
        Dim _customTime As Int16 = 30 ' wert in sekunden
        Try
            If PVADResse.BitAnzahl > 0 Then
                _customTime = LesePV16(PVADResse)
            End If

            f = New frmCleanScreen(_customTime)
            f.Show()
            f.BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    Private Function isLocked() As Boolean
        Select Case _mode
            Case Systemfeld_Modus.DateTime
                Return False
            Case Systemfeld_Modus.CALROZOInfo
                Return False
            Case Systemfeld_Modus.VKKInfo
                Return False
            ' Hardcopy is always locked. Meldesystem and Benutzerverwaltung are locked when their
            ' project feature is 0. Modes not listed fall out of the Select and return the default
            ' False.
            Case Systemfeld_Modus.Hardcopy
                Return True
            Case Systemfeld_Modus.Meldesystem
                Return (Projekt.Melde = 0)
            Case Systemfeld_Modus.Benutzerverwaltung
                Return (Projekt.PasswortVerwaltung = 0)
            Case Systemfeld_Modus.CleanScreen
                Return False

        End Select
    End Function

#Region " Methoden für die Meldeliste "

    Private Sub FülleListe(Optional ByVal Modus As Boolean = False, Optional ByVal Filter As String = "")

        Dim whereIsMyMeldung As Integer
        Dim meldeText As String = Nothing
        Dim pszInfo As String = Nothing
        Dim PszQuittiert As String = Nothing
        Dim InfoPdfFilePath As String = Nothing
        Dim pdf As String = Nothing
        Dim data As DataView = Nothing
        Dim _listItem As CListViewItem = Nothing
        Dim quittiert As Integer
        Dim tx As String = Nothing

        Try

            ' When the list is created here, a filter restored by loadKonfig replaces the Filter
            ' argument for this fill.
            If Not _listViewInitialized Then
                _listViewInitialized = True
                initListview()
                If Not p_filter Is Nothing AndAlso p_filter.Length > 0 Then
                    Filter = p_filter
                End If
            End If
            _listView.Items.Clear()
            ' History mode titles the first column with sLocale(18) and queries HoleMeldungsliste;
            ' pending mode uses sLocale(16) and HoleTempMeldungsliste. Both pass the current
            ' _sortOrder.
            If Modus = False Then
                With _listView
                    .Columns(0).Text = sLocale(18)
                    .Columns(2).Text = sLocale(19)
                    .Columns(3).Text = "?"
                    .Columns(4).Text = "»"
                End With
                MeldeSystem.HoleMeldungsliste(data, _sortOrder)
            Else
                With _listView
                    .Columns(0).Text = sLocale(16)
                    .Columns(2).Text = sLocale(19)
                    .Columns(3).Text = "?"
                    .Columns(4).Text = "»"
                End With
                MeldeSystem.HoleTempMeldungsliste(data, _sortOrder)
            End If

            ' überschreiben der Spaltenüberschriften
            If Not Modus Then
                ' The first header comes from field text 1 in history mode and field text 0 in
                ' pending mode. Texts 2 to 4 override columns 1 to 3 in both modes.
                If iFeldtexte(1) > 0 Then
                    tx = GetFieldtext(iFeldtexte(1), Projekt.AktuelleSprache + 1)
                    If Not tx Is Nothing AndAlso tx <> String.Empty Then
                        _listView.Columns(0).Text = tx
                    End If
                End If
            Else
                If iFeldtexte(0) > 0 Then
                    tx = GetFieldtext(iFeldtexte(0), Projekt.AktuelleSprache + 1)
                    If Not tx Is Nothing AndAlso tx <> String.Empty Then
                        _listView.Columns(0).Text = tx
                    End If
                End If
            End If
            If iFeldtexte(2) > 0 Then
                tx = GetFieldtext(iFeldtexte(2), Projekt.AktuelleSprache + 1)
                If Not tx Is Nothing AndAlso tx <> String.Empty Then
                    _listView.Columns(1).Text = tx
                End If
            End If
            If iFeldtexte(3) > 0 Then
                tx = GetFieldtext(iFeldtexte(3), Projekt.AktuelleSprache + 1)
                If Not tx Is Nothing AndAlso tx <> String.Empty Then
                    _listView.Columns(2).Text = tx
                End If
            End If
            If iFeldtexte(4) > 0 Then
                tx = GetFieldtext(iFeldtexte(4), Projekt.AktuelleSprache + 1)
                If Not tx Is Nothing AndAlso tx <> String.Empty Then
                    _listView.Columns(3).Text = tx
                End If
            End If

            ' BeginUpdate suspends redrawing while rows are added; EndUpdate below resumes it.
            _listView.BeginUpdate()

            ' _listView füllen
            For Each row As DataRowView In data

                ' The row's bit is the zero-based alarm number. Its info files use bit + 1, so bit
                ' 6 checks MSG0007 with the four extensions.
                whereIsMyMeldung = CInt(row("bit"))

                ' set _pdfFile   
                InfoPdfFilePath = System.IO.Path.Combine(m_ProjectFolder, "MSG" & Format(whereIsMyMeldung + 1, "0000"))

                If File.Exists(InfoPdfFilePath & ".pdf") OrElse _
                   File.Exists(InfoPdfFilePath & ".htm") OrElse _
                   File.Exists(InfoPdfFilePath & ".html") OrElse _
                   File.Exists(InfoPdfFilePath & ".TXT") Then

                    pdf = "?"
                Else
                    pdf = "-"
                End If

                PszQuittiert = ""
                pszInfo = ""

                ' Pending mode shows the row's own Eintrag text and calls GetMeldetext only to
                ' obtain the info string. History mode takes the text from GetMeldetext (bit * 3 +
                ' language outside hash mode).
                If Modus = True Then
                    meldeText = CStr(row("Eintrag"))
                    GetMeldetext(whereIsMyMeldung, 0, True, pszInfo)
                Else
                    If GlbMeldesystemHashmode Then
                        meldeText = GetMeldetext(whereIsMyMeldung, 0, True, pszInfo)
                    Else
                        meldeText = GetMeldetext(whereIsMyMeldung * 3 + Projekt.AktuelleSprache, 0, True, pszInfo)
                    End If

                End If

                ' A non-empty info string marks the last column with "»", which
                ' ListViewItemActivated uses as the jump marker.
                If pszInfo.Length > 0 Then

                    PszQuittiert = "»"
                Else
                    PszQuittiert = ""
                End If

                ' In Feld Eintrag kann ganz ohne " Picture " Information draufstehen
                ' oder "Picture BiB|ÌGR2|ÌPV1|ÌAR7"  kann sein

                Dim suchtext As Boolean = True

                If meldeText IsNot Nothing Then

                    ' Rows whose text lacks the filter, case-insensitively, are skipped; a blank
                    ' filter shows every row. Example: "pump" matches "Pumpe 3 Störung".
                    If Filter IsNot Nothing AndAlso Filter.Trim.Length > 0 AndAlso InStr(1, meldeText.ToLower, Filter.ToLower) = 0 Then
                        suchtext = False
                    End If

                    If suchtext Then
                        _listItem = CType(_listView.Items.Add(New CListViewItem(meldeText, CDate(row("Zeitpunkt")), whereIsMyMeldung, pdf, PszQuittiert)), CListViewItem)

                        ' Colours come from the first of the 16 configured ranges with a non-zero
                        ' end that contains bit + 1. Example: range 10 to 20 colours bit 14.
                        For i As Integer = 0 To 15
                            If Projekt.MeldeBisZeile(i) <> 0 Then
                                If whereIsMyMeldung + 1 >= Projekt.MeldeVonZeile(i) AndAlso whereIsMyMeldung + 1 <= Projekt.MeldeBisZeile(i) Then
                                    _listItem.BackColor = Projekt.MeldeHGFarbe(i)
                                    _listItem.ForeColor = Projekt.MeldeVGFarbe(i)
                                    Exit For
                                End If
                            End If
                        Next i

                        'Setzen meldestatus quittiert / unquittiert
                        quittiert = CInt(row("Quittiert"))
                        ' Only Quittiert values 0 to 3 select an icon, matching the four images in
                        ' _smallImageList.
                        If (quittiert >= 0) Then
                            If (quittiert <= 3) Then
                                _listItem.ImageIndex = quittiert
                            End If
                        End If
                    End If

                End If

            Next row

            ' The active filter is shown in the third column header between asterisks.
            If Not p_filter Is Nothing AndAlso p_filter.Length > 0 Then
                _listView.Columns(2).Text = sLocale(19) & " *" & p_filter & "*"
            End If

            _listView.EndUpdate()
        Catch

        Finally
            InfoPdfFilePath = Nothing
            meldeText = Nothing
            pdf = Nothing
            tx = Nothing
            _listItem = Nothing
            ' The DataView is disposed after each fill, even if filling throws.
            If Not data Is Nothing Then data.Dispose() : data = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' PDF Datei mit dem Standard PDF Reader anzeigen.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks></remarks>
    Private Sub ShowPDFFile(ByVal path As String)

        ' The path is handed to Process.Start as FileName, so the system's associated viewer opens
        ' the file. Its main window is then brought to the foreground.
        Try

            If Not path Is Nothing AndAlso path <> String.Empty Then

                Dim p As New System.Diagnostics.Process()
                With p.StartInfo
                    .FileName = path
                    .Arguments = ""
                End With

                p.Start()
                Dim handle As IntPtr = p.MainWindowHandle()
                SetActiveWindow(handle.ToInt32())
                SetForegroundWindow(handle)
                ShowWindow(handle, 1)

            End If
        Catch ex As Exception

            DebugMeldung("Error calling " & path, 0)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the HTML file in a modal help form. The form is 800x600 when the primary screen is at
    ''' least 800 px wide, otherwise 320x220, placed 20 px from the top and kept topmost.
    ''' </summary>
    Private Sub ShowHTMLFile(ByVal title As String, ByVal path As String)
        Try
            If Not path Is Nothing AndAlso path <> String.Empty Then
                Dim f As New frmMeldeSystemHilfe
                f.Text = title
                f.WebBrowser1.Url = New System.Uri(path)
                f.WebBrowser1.Visible = True
                f.TextBox1.Visible = False

                ' Determine width and height, based on screen resolution
                If Screen.PrimaryScreen.Bounds.Width >= 800 Then
                    f.Width = 800
                    f.Height = 600
                Else
                    f.Width = 320
                    f.Height = 220
                End If

                f.Top = 20
                f.TopMost = True
                f.ShowDialog()
                f.Dispose()
                f = Nothing
            End If

        Catch
        End Try
    End Sub

    Private Sub ShowTextFile(ByVal title As String, ByVal path As String)
        Try
            If File.Exists(path) Then

                Dim f As New frmMeldeSystemHilfe
                f.Text = title
                ' The whole file is read at once and decoded with Encoding.Default. An empty file
                ' gives an empty text.
                Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
                Dim buflen As Integer = CInt(fs.Length)
                Dim buffer(buflen - 1) As Byte
                fs.Read(buffer, 0, buflen)
                fs.Close()
                Dim _txt As String = System.Text.Encoding.Default.GetString(buffer, 0, buflen)
                f.TextBox1.Text = _txt
                f.WebBrowser1.Visible = False
                f.TextBox1.Visible = True

                ' Determine width and height, based on screen resolution
                If Screen.PrimaryScreen.Bounds.Width >= 800 Then
                    f.Width = 800
                    f.Height = 600
                Else
                    f.Width = 320
                    f.Height = 220
                End If

                f.Top = 20
                f.TopMost = True
                f.ShowDialog()
                f.Dispose()
                f = Nothing
            End If

        Catch
        End Try
    End Sub

    Private Sub saveKonfig()
        Dim writer As StreamWriter = Nothing
        Dim dat As String = Nothing

        Try

            If Not _listView Is Nothing Then

                If _listView.Columns.Count < 4 Then Exit Sub

                ' The layout is stored per picture and field in
                ' AlarmsConfig_<Bildnummer>_<Feldnummer>.txt. The file is overwritten each time.
                dat = System.IO.Path.Combine(m_ProjectFolder, "AlarmsConfig_" & Bildnummer.ToString & "_" & Feldnummer.ToString & ".txt")
                ' Writes one "Cn:width" line for each of the five columns and a "Filter:" line
                ' only when a filter is set. Example: "C2:300".
                writer = New StreamWriter(dat, False)
                With writer
                    .WriteLine("C0:" & _listView.Columns(0).Width.ToString)
                    .WriteLine("C1:" & _listView.Columns(1).Width.ToString)
                    .WriteLine("C2:" & _listView.Columns(2).Width.ToString)
                    .WriteLine("C3:" & _listView.Columns(3).Width.ToString)
                    .WriteLine("C4:" & _listView.Columns(4).Width.ToString)
                    If Not p_filter Is Nothing AndAlso p_filter.Length > 0 Then
                        .WriteLine("Filter:" & p_filter)
                    End If
                End With
            End If

        Catch

        Finally
            dat = Nothing
            If Not writer Is Nothing Then
                writer.Close()
                writer = Nothing
            End If
        End Try
    End Sub

    Private Sub loadKonfig()
        Dim reader As StreamReader = Nothing
        Dim dat As String = Nothing
        Dim lineText As String = Nothing
        Dim sp() As String = Nothing
        Dim w As Integer

        Try

            If Not _listView Is Nothing Then

                ' Lists with fewer than four columns are not configured.
                If _listView.Columns.Count < 4 Then Exit Sub

                ' Erzeuge ein Filenamen und lade infos von disk  
                dat = System.IO.Path.Combine(m_ProjectFolder, "AlarmsConfig_" & Bildnummer.ToString & "_" & Feldnummer.ToString & ".txt")

                ' Falls vorhanden, laden
                If File.Exists(dat) Then
                    ' Each line is split at colons. Key names are matched case-insensitively, and
                    ' a width is applied only if it parses as a positive integer. Example:
                    ' "C2:300" sets column 2, while "C2:0" is ignored.
                    reader = New StreamReader(dat)

                    Do While reader.Peek() > -1

                        ' read to end of line
                        lineText = reader.ReadLine()

                        ' check for colon
                        If Not lineText Is Nothing AndAlso _
                           lineText.IndexOf(":") >= 0 Then

                            ' split in two strings, based on colon
                            sp = lineText.Split(New Char(0) {":"c})

                            ' we need two results
                            If Not sp Is Nothing AndAlso _
                               sp.Length >= 2 Then

                                ' get the rest
                                If Not sp(0) Is Nothing AndAlso Not sp(1) Is Nothing AndAlso _
                                   IntegerTryParse(sp(1).Trim(), w) AndAlso w > 0 Then

                                    sp(0) = sp(0).Trim()

                                    Select Case True

                                        Case String.Compare(sp(0), "C0", True) = 0

                                            _listView.Columns(0).Width = w

                                        Case String.Compare(sp(0), "C1", True) = 0

                                            _listView.Columns(1).Width = w

                                        Case String.Compare(sp(0), "C2", True) = 0

                                            _listView.Columns(2).Width = w

                                        Case String.Compare(sp(0), "C3", True) = 0

                                            _listView.Columns(3).Width = w

                                        Case String.Compare(sp(0), "C4", True) = 0

                                            _listView.Columns(4).Width = w
                                    End Select


                                End If
                                ' The filter key is checked outside the width condition, so a
                                ' non-numeric value such as "Filter:abc" is still restored.
                                If sp(0).Trim.ToLower = "filter" Then
                                    p_filter = sp(1).Trim
                                End If

                            End If
                        End If
                    Loop
                End If

            End If

        Catch
        Finally
            dat = Nothing
            lineText = Nothing
            sp = Nothing
            If Not reader Is Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try
    End Sub


    Private Sub GroupedTimerEdit_Tick(sender As Object, e As EventArgs) Handles GroupedTimerEdit.Tick
        'Deaktivere Timer
        GroupedTimerEdit.Enabled = False
        ' The timer is one-shot and only acts if the group is still Aktiv. With a password check,
        ' a missing permission leaves the group Aktiv; a granted one clears GroupEditBeginFlag.
        ' Without a check the flag is set, so the next click is absorbed.
        If _mode = Systemfeld_Modus.FeldGruppierung Then
            If FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aktiv Then
                'Mache auf Edit
                If Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then  'Personnummer vorhanden und Berechtigungsabfrage aktiviert
                    If Not fr.BerechtigungVorhanden(Passwort) Then
                        'Authorized nicht vorhanden
                        Exit Sub
                    End If
                    GroupEditBeginFlag = False
                Else
                    GroupEditBeginFlag = True
                End If
                ' Entering Edit sets the global edit flags, clears all group markers, turns off
                ' rectangle grouping and forces other groups out of Edit. The current members are
                ' then handed to the picture as the starting selection.
                FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Edit
                glb_GroupEditMode = True
                glb_GroupEditNR = Feldnummer
                GroupEdit_InAktiv_zeigen_ALL()
                GroupEdit_DisableRahmen()
                GroupEdit_DisableOther()
                fr.SetGroupEditMode(listGrouped)
                ' The 3 s guard starts here. Until it expires, OnClick in Edit mode neither ends
                ' nor saves the edit.
                GroupedTimerEditFlag = True
                GroupedTimerEditEnd.Interval = 3000
                GroupedTimerEditEnd.Enabled = True

            End If
        End If


    End Sub

    Private Sub GroupedTimerEditEnd_Tick(sender As Object, e As EventArgs) Handles GroupedTimerEditEnd.Tick
        ' Ends the guard period. From now on a click in Edit mode runs GroupEdit_END and saves the
        ' group.
        GroupedTimerEditEnd.Enabled = False
        GroupedTimerEditFlag = False
    End Sub

#End Region

#End Region
End Class
