' Builds menu fields for the runtime form from stored control records, paints the three-colour
' frame that marks the active input field, reacts to mouse clicks and to the form closing, and
' picks the input field that an arrow key moves the cursor to. MenüHinzufügen turns a CControl
' record into a CMenü and, unless the field is meant for a log, paints it, adds it to the form and
' hooks its click to Menüfeld_Click. The mouse and closing handlers work on state shared with the
' rest of frmRuntime: the status bar, the per-channel error flags, the job lists of each station
' and the global picture offset copies. Feld_Move_Cursor reads Eingabefeldliste and
' AktuellesEingabeFeld and returns the number of the field to go to.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Math
Imports System.Text
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every setting of one stored control record into a new CMenü and returns it. With
    ''' Protokollfeld = True the field is only built, so the caller must place it; otherwise it is
    ''' also painted, added to Me.Controls and hooked to Menüfeld_Click.
    ''' </summary>
    Public Function MenüHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Dim pPV As PVADR
        Dim farbe, SymbolIndex, SymbolGruppenIndex As Integer
        Dim SymbolPfad As String
        Dim i As Integer
        Dim Index As Integer
        Dim KeineLampen As Boolean
        Dim AktionsindexStr As String
        Dim AktionsIndex As Integer
        Dim fs As FieldStatus
        Dim MKFeld As CMenü

        MKFeld = New CMenü
        ' Two bytes of the text parameters form one info text number, high byte in TextPara(5) and
        ' low byte in TextPara(4): TextPara(5) = 1 and TextPara(4) = 44 give 1 * 256 + 44 = 300.
        MKFeld.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        If ctl.FieldFontEx Is Nothing Then
        Else
            ' Extended font data is taken over only when the record has at least one entry; a
            ' Nothing or empty array leaves the CMenü default in place.
            If ctl.FieldFontEx.Length > 0 Then
                ReDim MKFeld.FieldFontEx(ctl.FieldFontEx.Length)
                MKFeld.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        MKFeld.LayerNR = ctl.LayerNR

        MKFeld.Effects = ctl.Effect

        MKFeld.Feldnummer = ctl.FeldNum
        MKFeld.Feldname = ctl.FeldNam.Trim
        MKFeld.Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
        MKFeld.Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
        MKFeld.Passwort = ctl.Passwort
        ' Bit &H80 of TextPara(0) marks a symbol field; a text angle is taken from TextPara(3)
        ' only when the bit is clear, so symbol fields keep their default angle.
        If (ctl.TextPara(0) And &H80) Then
        Else
            MKFeld.TextWinkel = ctl.TextPara(3)
        End If

        ' Bit &H40 makes the field transparent and also sets the form-wide hasTransparentControls
        ' flag, which no step here ever resets.
        If (ctl.TextPara(0) And &H40) Then
            MKFeld.Transparent = True
            hasTransparentControls = True
        End If


        ' The process value address is assembled from the four address parts of the record before
        ' it is handed to the field as one structure.
        pPV.GR = ctl.Adresse1
        pPV.PV = ctl.Adresse2
        pPV.Offset = ctl.Adresse3
        pPV.BitAnzahl = ctl.Adresse4
        pPV.ArrayIndex = ctl.BildOffset_Array
        pPV.ArrayIndex = ctl.HauptArrayIndex

        MKFeld.PVADResse = pPV





        ' Each stored colour value is split into its red, green and blue parts by the Red, Green
        ' and Blue helpers; entries 0 and 1 are the two background colours, 2 and 3 the two
        ' foreground colours.
        farbe = ctl.Farbwahl(0)
        MKFeld.Hintergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(1)
        MKFeld.Hintergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(2)
        MKFeld.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(3)
        MKFeld.Vordergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))


        MKFeld.Darstellung_3D = ctl.D3Darst
        MKFeld.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        MKFeld.Schriftgrößen = New Int32() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        MKFeld.Textparameter(0) = ctl.TextPara(0)
        MKFeld.Textparameter(1) = ctl.TextPara(1)
        MKFeld.Textparameter(2) = ctl.TextPara(2)
        Dim SymbolSuffixStr As String = ""
        ' Winkel selects a file name suffix, so a rotated symbol is loaded from its own picture
        ' file; 0 or any other value keeps the unrotated file.
        Select Case ctl.Winkel
            Case 1
                SymbolSuffixStr = "_90"
            Case 2
                SymbolSuffixStr = "_180"
            Case 3
                SymbolSuffixStr = "_270"
            Case Else
                'Nix
        End Select

        ' Projects written by an editor whose version number is above this threshold store the
        ' alignment in Nachkomma; older projects always get alignment 1.
        If Projekt.ProjektEditorVersion > 184680449 Then
            MKFeld.Ausrichtung = ctl.Nachkomma
        Else
            MKFeld.Ausrichtung = 1
        End If

        If (MKFeld.Textparameter(0) And &H80) Then
            MKFeld.AlsSymbol = True
            For i = 0 To 1
                ' A TextVote value packs a group and a symbol number as group * 100 + symbol: 1203
                ' with Winkel = 1 gives group 12, symbol 3 and the file VISSYMBO\12\03_90.png
                ' below the project folder. The value -1 means no symbol for that state.
                SymbolIndex = ctl.TextVote(i) Mod 100
                SymbolGruppenIndex = ctl.TextVote(i) \ 100
                If ctl.TextVote(i) = -1 Then
                    'Nix 
                Else
                    SymbolPfad = ""
                    SymbolPfad = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & SymbolGruppenIndex.ToString("D2") & IO.Path.DirectorySeparatorChar & SymbolIndex.ToString("D2") & SymbolSuffixStr & ".png"
                    MKFeld.Symbole(i) = GetSymbolFromCache(SymbolPfad)
                End If
            Next i
        Else
            MKFeld.AlsSymbol = False
            ' Without symbols, TextVote holds text numbers for the two states; only values above 0
            ' are stored, so 0 and negative values keep the field's default text entry.
            For i = 0 To 1
                Index = ctl.TextVote(i)
                If Index > 0 Then MKFeld.iFeldtexte(i) = Index
            Next i
        End If

        ' The field gets the language that is current at creation time.
        MKFeld.Sprache = Projekt.AktuelleSprache
        MKFeld.Rounded = ctl.Rounded
        MKFeld.Aufruf = ctl.Aufruf
        MKFeld.Bild_Offset_GR = ctl.BildOffset_GR
        MKFeld.Bild_Offset_PV = ctl.BildOffset_PV ' QS-Projekte
        MKFeld.Bild_Offset_Array = ctl.BildOffset_Array
        MKFeld.Bild_Offset_Station = ""
        MKFeld.Bild_Offset_Datenbereich = ""
        MKFeld.Bild_Offset_Offset = ""

        '079 ================================================================
        '            Formel in die Felder Station, Datenbereich und Offset zerlegen
        '            -----------------------------------------------------------------------
        Dim Formel As String = ctl.Formel
        ' The formula text is split at semicolons into station, data area and offset: "S1;DB5;10"
        ' fills all three, "S1" fills only the station and leaves the other two empty, and any
        ' part after the third is ignored.
        If Formel.Trim.Length > 0 Then
            Dim strFormelSplit As String() = Split(Formel, ";")
            If strFormelSplit.Length > 0 Then
                MKFeld.Bild_Offset_Station = strFormelSplit(0)
                If strFormelSplit.Length > 1 Then
                    MKFeld.Bild_Offset_Datenbereich = strFormelSplit(1)
                    If strFormelSplit.Length > 2 Then
                        MKFeld.Bild_Offset_Offset = strFormelSplit(2)
                    End If
                End If
            End If
        End If
        '079 ================================================================

        If Projekt.MenueInActive Then
            ' A call text such as "bib5" sets KeineLampen, drops the first three characters and
            ' leaves "5", so action index 5 is evaluated like a plain "5".
            AktionsindexStr = MKFeld.Aufruf.Trim.ToLower
            If AktionsindexStr <> "" Then
                If AktionsindexStr.StartsWith("bib") Then
                    KeineLampen = True
                    AktionsindexStr = Microsoft.VisualBasic.Right(AktionsindexStr, AktionsindexStr.Length - 3)
                End If
                ' Convert.ToInt32 throws on a call text that is not a whole number after the
                ' prefix is removed, and the exception leaves this function.
                AktionsIndex = System.Convert.ToInt32(AktionsindexStr)
                Select Case AktionsIndex
                    Case -3, -2, -1
                        'Nicht auswerten
                    Case Else
                        ' Action index n refers to picture number n + 1; the negative indices -3
                        ' to -1 are skipped above. A field that would open the picture already
                        ' shown is made inactive, except while OldBildInBild is set.
                        Dim AktuelleBildNummer As Integer = AktionsIndex + 1
                        If (AktuelleBildNummer = Fr.m_iBildIndex) And Not OldBildInBild Then
                            ' The status is read into a local, changed and assigned back, so the
                            ' change goes through the Status setter.
                            fs = MKFeld.Status
                            fs.Inactive = True
                            MKFeld.Status = fs
                        End If
                End Select
            End If
        End If

        MKFeld.Eingabefeld = True

        MKFeld.Eingabefeld = True
        ' Log fields skip painting, adding to the form and the click hookup, so they receive no
        ' Menüfeld_Click events.
        If Not Protokollfeld Then
            ' The parent background is painted into the field first only when pre-drawing is on
            ' and the field's layer is shown, which lets transparent fields show the right
            ' background.
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then MKFeld.PaintParent(m_Hintergrundbild)

            MKFeld.Aktualisieren()

            Me.Controls.Add(MKFeld)

            AddHandler MKFeld.MenüClick, AddressOf Menüfeld_Click
        End If
        Return MKFeld
    End Function
    ''' <summary>
    ''' Frees memory when the form closes. A main picture sets BeendenFlag; a picture-in-picture
    ''' form instead turns its pending station jobs into jobs outside the picture, and in both cases
    ''' the global offset copies are restored or reset.
    ''' </summary>
    Private Sub frmRuntime_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ClearMem()
        If Not m_bBildImBild Then
            BeendenFlag = True
        Else
            Dim c As Integer = BildVDFListe.Count
            Dim StationsNR As Integer
            Dim KasArrayIndex As Integer

            Dim KAS As kAuftraege_Struct
            ' Stations 0 to 8 are checked and only those with an active channel are touched.
            For StationsNR = 0 To 8 Step 1

                If Kanal_Info(StationsNR).Aktiv Then
                    For KasArrayIndex = 0 To kAuftraege(StationsNR).Count - 1 Step 1
                        ' Each job with BildInBild set is switched to NichtImBild and stored back
                        ' into the list, so the change lands in the list even when the element is
                        ' a value-type copy.
                        KAS = kAuftraege(StationsNR)(KasArrayIndex)
                        If KAS.BildInBild Then
                            KAS.BildInBild = False
                            KAS.NichtImBild = True
                            kAuftraege(StationsNR)(KasArrayIndex) = KAS
                        End If
                    Next
                End If

            Next

        End If

        ' A form shown inside another picture restores the numeric offsets saved in the _BCK
        ' copies; otherwise they go back to 0. The three string offsets are cleared in both cases.
        If BildImBild Then
            glb_BildOffset_GR_Copy = glb_BildOffset_GR_Copy_BCK
            glb_BildOffset_PV_Copy = glb_BildOffset_PV_Copy_BCK
            glb_BildOffset_Array_Copy = glb_BildOffset_Array_Copy_BCK
        Else
            glb_BildOffset_GR_Copy = 0
            glb_BildOffset_PV_Copy = 0
            glb_BildOffset_Array_Copy = 0
        End If


        glb_BildOffset_Station_Copy = ""
        glb_BildOffset_Datenbereich_Copy = ""
        glb_BildOffset_Offset_Copy = ""
    End Sub
    ''' <summary>
    ''' Draws three nested one-pixel frames around the box x, y, w, h: the first pen at 3 pixels
    ''' outside, the second at 2 and the third at 1. For x = 10, y = 20, w = 30, h = 5 the outer top
    ''' line runs from (7, 17) to (42, 17) and the outer bottom line lies at y = 27.
    ''' </summary>
    Private Sub PaintCursorBox(ByVal grOff As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim myPen2 As Pen
        Dim myPen1 As Pen
        Dim myPen As Pen
        Try
            ' When the input frame is hidden nothing is drawn; the Finally block still runs and
            ' its Nothing checks cover the pens that were never created.
            If EingabeRahmenUnsichtbar Then Exit Sub
            myPen1 = New Pen(System.Drawing.Color.Red)
            myPen2 = New Pen(System.Drawing.Color.Yellow)
            myPen = New Pen(System.Drawing.Color.Blue)
            ' glbCursorArt values 1 to 6 choose a colour set for the outer, middle and inner
            ' frame; any other value keeps red, yellow and blue.
            Select Case glbCursorArt
                Case 1
                    myPen1.Color = Color.Black
                    myPen2.Color = Color.Gray
                    myPen.Color = Color.White
                Case 2
                    myPen1.Color = Color.White
                    myPen2.Color = Color.White
                    myPen.Color = Color.White
                Case 3
                    myPen1.Color = Color.Black
                    myPen2.Color = Color.Yellow
                    myPen.Color = Color.Yellow
                Case 4
                    myPen1.Color = Color.Black
                    myPen2.Color = Color.Gray
                    myPen.Color = Color.Green
                Case 5
                    myPen1.Color = Color.Blue
                    myPen2.Color = Color.Turquoise
                    myPen.Color = Color.White
                Case 6
                    myPen1.Color = Color.White
                    myPen2.Color = Color.Turquoise
                    myPen.Color = Color.Blue
                Case Else
                    myPen1.Color = Color.Red
                    myPen2.Color = Color.Yellow
                    myPen.Color = Color.Blue
            End Select

            grOff.DrawLine(myPen1, x - 3, y - 3, x + w + 2, y - 3)
            grOff.DrawLine(myPen2, x - 2, y - 2, x + w + 1, y - 2)
            grOff.DrawLine(myPen, x - 1, y - 1, x + w, y - 1)
            grOff.DrawLine(myPen1, x - 3, y - 2, x - 3, y + h + 1)
            grOff.DrawLine(myPen2, x - 2, y - 2, x - 2, y + h + 1)
            grOff.DrawLine(myPen, x - 1, y - 1, x - 1, y + h)
            grOff.DrawLine(myPen1, x + w + 2, y - 3, x + w + 2, y + h + 2)
            grOff.DrawLine(myPen2, x + w + 1, y - 2, x + w + 1, y + h + 1)
            grOff.DrawLine(myPen, x + w, y - 1, x + w, y + h)
            grOff.DrawLine(myPen1, x - 3, y + h + 2, x + w + 2, y + h + 2)
            grOff.DrawLine(myPen2, x - 2, y + h + 1, x + w + 1, y + h + 1)
            grOff.DrawLine(myPen, x - 1, y + h, x + w, y + h)
        Catch

        Finally
            ' Exceptions while drawing are swallowed, and the pens are disposed on every path.
            If myPen1 IsNot Nothing Then myPen1.Dispose()
            If myPen2 IsNot Nothing Then myPen2.Dispose()
            If myPen IsNot Nothing Then myPen.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Handles a click on the form itself: records which buttons are pressed, may start a group
    ''' selection rectangle, closes a drop-down table of the current field, shows or hides the
    ''' status bar, clears pending I/O errors and stores the click position.
    ''' </summary>
    Private Sub frmRuntime_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' The three buttons set separate globals to the bit values 1, 2 and 4; this handler only
        ' sets them, it never clears them.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 1
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 2
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 4
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If GLB_GroupFieldsSimple Then
                ' A pending field-down flag is consumed by this click, so no new rectangle is
                ' started after a click that a field has already claimed.
                If GLB_GroupFieldsSimpleRect_FieldDown Then
                    GLB_GroupFieldsSimpleRect_FieldDown = False
                Else
                    ' A new rectangle is started unless step 1 is already running: it begins at
                    ' the click point with size 0 and the step is set to 1.
                    If (GLB_GroupFieldsSimpleRect_Schrittkette < 1) Or (GLB_GroupFieldsSimpleRect_Schrittkette >= 2) Then
                        GLB_GroupFieldsSimpleRect.X = e.X
                        GLB_GroupFieldsSimpleRect.Y = e.Y
                        GLB_GroupFieldsSimpleRect.Width = 0
                        GLB_GroupFieldsSimpleRect.Height = 0
                        GLB_GroupFieldsSimpleRect_Schrittkette = 1
                        Dim update As Boolean = False
                        ' Starting a new rectangle removes the group marking from every
                        ' CSteuerelement, and the form is repainted only when at least one marking
                        ' was actually removed.
                        For Each ctl As Control In Me.Controls
                            If TypeOf ctl Is CSteuerelement Then
                                Dim csctl As CSteuerelement = CType(ctl, CSteuerelement)
                                If csctl.GroupMode_Rectangle Then
                                    csctl.GroupMode_Rectangle = False
                                    csctl.Invalidate()
                                    update = True
                                End If
                            End If
                        Next

                        If update Then
                            Me.Invalidate()
                        End If
                    End If
                End If
            End If
        End If
        ' lastActivity holds the time of the latest click.
        lastActivity = DateTime.Now
        Dim t As CTabelle = Nothing
        Dim fe As EingabeFeldType
        fe.Index = -1
        ' A table of the current input field that is open in mode 1 is hidden, and both the table
        ' and the form are repainted at once so the area behind it shows before anything else
        ' runs; only the first such table is handled.
        If AktuellesEingabeFeld >= 0 Then
            ' Hat das letzte Feld noch eine Tabelle aufgeklappt?
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is CTabelle Then
                    t = CType(ctl, CTabelle)
                    If t.Feldnummer = AktuellesEingabeFeld Then
                        If t.Modus = 1 Then
                            t.Visible = False
                            t.Invalidate()
                            t.Update()
                            Me.Invalidate()
                            Me.Update()
                            Exit For
                        End If
                    End If

                End If
            Next
        End If
        Dim FehlerStehtAn As Boolean
        Dim KanalNR As Integer

        FehlerStehtAn = False
        ' A click inside the small status bar area shows the full status bar unless the project
        ' disables it through bit 2 of KleineStatusleiste or OhneStatusleiste; in a
        ' picture-in-picture form the click goes to the parent form's handler instead.
        If (e.Y >= KleineStatusLeiste_Ypos) And (e.Y <= KleineStatusLeiste_Ypos + m_statusleiste.Height) Then
            If (e.X >= KleineStatusLeiste_Xpos) And (e.X <= KleineStatusLeiste_Xpos + m_statusleiste.Width) Then
                If (Projekt.KleineStatusleiste And 2) <> 0 OrElse Projekt.OhneStatusleiste > 0 Then
                Else
                    If Not m_bBildImBild Then
                        m_statusleiste.Show()
                        m_statusleiste.BringToFront()
                    Else
                        m_ParentForm.frmRuntime_MouseDown(sender, e)
                    End If
                End If
            Else
                FehlerStehtAn = True
            End If
        Else
            FehlerStehtAn = True
        End If
        ' The status bar is hidden only for clicks outside that area; a click inside it while the
        ' bar is disabled leaves the bar as it is.
        If FehlerStehtAn Then
            m_statusleiste.Hide()
        End If
        ' Wenn  I/O Fehler gemeldet sind, sollten durch einen Mausklick auf Offline oder Klappe geschlossen werden

        For KanalNR = 0 To 8 Step 1
            ' Any click acknowledges pending I/O errors: each of channels 0 to 8 with a pending
            ' error gets its flag cleared, onlineFehler(False) is called and the status bar is
            ' hidden.
            If Kanal_Info(KanalNR).FehlerStehtAn Then
                Kanal_Info(KanalNR).FehlerStehtAn = False
                fr.onlineFehler(False)
                m_statusleiste.Hide()

            End If
        Next
        glbMouseX = e.X
        glbMouseY = e.Y
    End Sub
    ''' <summary>
    ''' Returns the number of the field the cursor goes to for Direction 1 = right, 2 = down, 3 =
    ''' left and 4 = up. The search runs in up to three stages: first the nearest field that lies on
    ''' that side and overlaps the current one, then, with no field on that side at all, the field
    ''' at the far opposite edge, otherwise the field with the lowest weighted distance.
    ''' </summary>
    Public Function Feld_Move_Cursor(ByVal Direction As Integer) As Integer
        Dim i, ii As Integer
        Dim FeldR As EingabeFeldType
        Dim x, ltr, y As Integer, ltrObj As EingabeFeldType
        Dim Found As Boolean
        Dim Dist As Integer
        Dim distL, distT As Integer

        Try

            ' With fewer than two fields there is nowhere to move, so the current field index is
            ' returned unchanged.
            If Eingabefeldliste.Count < 2 Then
                Return (AktuellesEingabeFeld)
            End If

            ' AktuellesEingabeFeld is used as a position in the list, while the value returned
            ' below is the NR of the chosen field.
            m_FeldEingabe = CType(Eingabefeldliste.GetByIndex(AktuellesEingabeFeld), EingabeFeldType)
            i = m_FeldEingabe.X
            Dist = 0
            ii = 0

            Found = False
            ltr = -1
            distL = -1
            distT = -1
            For ii = 0 To Eingabefeldliste.Count - 1
                ltrObj = CType(Eingabefeldliste.GetByIndex(ii), EingabeFeldType)

                FeldR = ltrObj

                Dim moveOk As Boolean = False
                ' 1.) Feld rechts
                Select Case Direction
                    Case 1
                        If FeldR.X >= m_FeldEingabe.X + m_FeldEingabe.W Then moveOk = True
                    Case 2
                        If (FeldR.Y >= m_FeldEingabe.Y + m_FeldEingabe.H) Then moveOk = True
                    Case 3
                        If (FeldR.X + FeldR.W <= m_FeldEingabe.X) Then moveOk = True
                    Case 4
                        If (FeldR.Y + FeldR.H <= m_FeldEingabe.Y) Then moveOk = True
                End Select
                If moveOk Then
                    Found = True ' Found = all points/fields "Right" (Direction = 1)
                    Dim isOver As Boolean = False
                    Select Case Direction
                        Case 1, 3
                            isOver = False
                            ' For left and right moves the vertical ranges of both fields must
                            ' touch or contain each other; fields that are only diagonal to the
                            ' current one fail this test.
                            If (m_FeldEingabe.Y >= FeldR.Y And m_FeldEingabe.Y + m_FeldEingabe.H <= FeldR.Y + FeldR.H) Then isOver = True
                            If (FeldR.Y < m_FeldEingabe.Y And FeldR.Y + FeldR.H > m_FeldEingabe.Y + m_FeldEingabe.Y) Then isOver = True
                            If (FeldR.Y >= m_FeldEingabe.Y And FeldR.Y < m_FeldEingabe.Y + m_FeldEingabe.H) Then isOver = True
                            If (FeldR.Y + FeldR.H >= m_FeldEingabe.Y And FeldR.Y + FeldR.H < m_FeldEingabe.Y + m_FeldEingabe.H) Then isOver = True
                            If isOver Then
                                Select Case Direction
                                    Case 1
                                        ' Among overlapping fields on the right the one whose left
                                        ' edge is closest wins: current X = 100 and candidates at
                                        ' X = 160 and X = 220 give distances 60 and 120, so the
                                        ' field at 160 is chosen. The first candidate seeds distL,
                                        ' and a later one replaces it only when strictly closer,
                                        ' so on a tie the earlier list entry stays.
                                        If distL = -1 Then
                                            distL = FeldR.X - m_FeldEingabe.X
                                            ltr = FeldR.NR
                                        End If

                                        If (FeldR.X - m_FeldEingabe.X < distL) Then ' X on Right, choose the field/point with the smallest Distance/Offset between both - direct right
                                            distL = FeldR.X - m_FeldEingabe.X
                                            ltr = FeldR.NR

                                        End If
                                    Case 3
                                        If distL = -1 Then
                                            distL = m_FeldEingabe.X - FeldR.X
                                            ltr = FeldR.NR
                                        End If

                                        If (m_FeldEingabe.X - FeldR.X < distL) Then
                                            distL = m_FeldEingabe.X - FeldR.X
                                            ltr = FeldR.NR

                                        End If
                                End Select
                            End If
                        Case 2, 4

                            isOver = False
                            If (m_FeldEingabe.X >= FeldR.X And m_FeldEingabe.X + m_FeldEingabe.W <= FeldR.X + FeldR.W) Then isOver = True
                            If (FeldR.X < m_FeldEingabe.X And FeldR.X + FeldR.W > m_FeldEingabe.X + m_FeldEingabe.W) Then isOver = True
                            If (FeldR.X >= m_FeldEingabe.X And FeldR.X < m_FeldEingabe.X + m_FeldEingabe.W) Then isOver = True
                            If (FeldR.X + FeldR.W >= m_FeldEingabe.X And FeldR.X + FeldR.W < m_FeldEingabe.X + m_FeldEingabe.W) Then isOver = True
                            ' For up and down moves the horizontal ranges must overlap, and the
                            ' candidate whose top edge is closest in Y wins, chosen the same way
                            ' as for left and right.
                            If isOver Then
                                Select Case Direction
                                    Case 2
                                        If distT = -1 Then
                                            distT = FeldR.Y - m_FeldEingabe.Y
                                            ltr = FeldR.NR
                                        End If
                                        If (FeldR.Y - m_FeldEingabe.Y < distT) Then
                                            distT = FeldR.Y - m_FeldEingabe.Y
                                            ltr = FeldR.NR

                                        End If
                                    Case 4
                                        If distT = -1 Then
                                            distT = m_FeldEingabe.Y - FeldR.Y
                                            ltr = FeldR.NR
                                        End If
                                        If (m_FeldEingabe.Y - FeldR.Y < distT) Then
                                            distT = m_FeldEingabe.Y - FeldR.Y
                                            ltr = FeldR.NR

                                        End If
                                End Select
                            End If

                    End Select
                End If

            Next

            ' Zurückgabe, falls ein Feld gefunden wurde
            If ltr > -1 Then
                ' A field found in the first stage is returned at once, and the other two stages
                ' are skipped.
                Feld_Move_Cursor = ltr
                Exit Function
            End If


            ' Found is False only when no field lies on the requested side at all; the cursor then
            ' wraps to the opposite edge, so right picks the leftmost field, down the topmost,
            ' left the rightmost and up the lowest.
            If Not Found Then
                ' Es wurde keine Feld gefunden. Das Bild ist leer oder die letzte Eingabe steht mitten in einem Textfeld.
                ' Es wird das anderste Feld zurückgegeben, je nach Bewegungsrichtung.
                ' Es wird keine Entfernung aus gerechnet. Das Bild wird einmal komplett durchsucht.
                x = -1
                ltr = -1
                For ii = 0 To Eingabefeldliste.Count - 1
                    ltrObj = CType(Eingabefeldliste.GetByIndex(ii), EingabeFeldType)
                    FeldR = ltrObj
                    Select Case Direction
                        Case 1
                            ' ltr holds a coordinate here and x the number of the best field so
                            ' far; the first field seeds both.
                            If ltr = -1 Then
                                ltr = FeldR.X
                                x = FeldR.NR
                            End If
                            ' Feld wird gesucht, dass möglichst weit links steht (gilt nur wenn der Cursor nach rechts geht, weil das erste Feld angezeigt werden soll)
                            If (FeldR.X < ltr) Then
                                ltr = FeldR.X
                                x = FeldR.NR
                            End If
                        Case 2
                            If ltr = -1 Then
                                ltr = FeldR.Y
                                x = FeldR.NR
                            End If
                            If (FeldR.Y < ltr) Then
                                ltr = FeldR.Y
                                x = FeldR.NR
                            End If
                        Case 3
                            If ltr = -1 Then
                                ltr = FeldR.X
                                x = FeldR.NR
                            End If
                            If (FeldR.X > ltr) Then
                                ltr = FeldR.X
                                x = FeldR.NR
                            End If
                        Case 4
                            If ltr = -1 Then
                                ltr = FeldR.Y
                                x = FeldR.NR
                            End If
                            If (FeldR.Y > ltr) Then ' Y in unten, das unterste nehmen
                                ltr = FeldR.Y
                                x = FeldR.NR
                            End If
                    End Select
                Next

                If x = -1 Then
                    ' Es wurde kein Feld gefunden. Es kann sich nur um ein Textfeld handeln, das verlassen wird.
                    ' Der Benutzer hat dieses Textfeld quasi verlassen.
                    Feld_Move_Cursor = AktuellesEingabeFeld_FeldNummer
                    Exit Function

                End If
                Feld_Move_Cursor = x
            Else
                ' Feld bewegung
                ' Der nächste Feld wird ermittelt, indem immer die Mittelpunkt-Entfernung zum allen anderen Feldern
                ' gerechnet wird.
                ' Das Feld mit dem kürzesten Abstand kriegt den Fokus.
                ltr = -1
                ' y becomes the centre line of the current field, horizontal for left and right
                ' moves and vertical for up and down, and is compared with the centre of each
                ' candidate.
                x = -1
                Select Case Direction
                    Case 1, 3
                        ' CInt on the halved size rounds to even, so a height of 5 adds 2 and a
                        ' height of 7 adds 4.
                        y = m_FeldEingabe.Y + CInt(m_FeldEingabe.H / 2) ' Y-Achsenkreuz
                    Case 2, 4
                        y = m_FeldEingabe.X + CInt(m_FeldEingabe.W / 2) ' X-Achsenkreuz
                End Select
                Dim eingabeLTR As Integer
                For ii = 0 To Eingabefeldliste.Count - 1
                    eingabeLTR = -1
                    ltrObj = CType(Eingabefeldliste.GetByIndex(ii), EingabeFeldType)
                    FeldR = ltrObj
                    Dim moveOK As Boolean = False
                    Select Case Direction
                        Case 1  ' moveOK = all points/fields "Right" from fieldl
                            If (FeldR.X >= m_FeldEingabe.X + m_FeldEingabe.W) Then moveOK = True
                        Case 2
                            If (FeldR.Y >= m_FeldEingabe.Y + m_FeldEingabe.H) Then moveOK = True
                        Case 3  'FeldR.X < m_FeldEingabe.X "left"
                            If (FeldR.X + FeldR.W <= m_FeldEingabe.X) Then moveOK = True
                        Case 4
                            If (FeldR.Y + FeldR.H <= m_FeldEingabe.Y) Then moveOK = True
                    End Select
                    If moveOK Then
                        'Entfernung
                        Select Case Direction
                            Case 1 ' ******  "right" 
                                ' The score is twice the distance along the movement axis plus the
                                ' offset between the centre lines, so a field straight ahead beats
                                ' a field at the same distance that is far off to the side.
                                Dim L As Integer = (FeldR.X - m_FeldEingabe.X + m_FeldEingabe.W) * 2
                                Dim T As Integer = FeldR.Y + CInt(FeldR.H / 2)
                                If T < y Then
                                    eingabeLTR = L + (y - T)
                                Else
                                    eingabeLTR = L + (T - y)
                                End If
                            Case 2
                                Dim L As Integer = (FeldR.Y - m_FeldEingabe.H - m_FeldEingabe.Y) * 2
                                Dim T As Integer = FeldR.X + CInt(FeldR.W / 2)
                                If T < y Then
                                    eingabeLTR = L + (y - T)
                                Else
                                    eingabeLTR = L + (T - y)
                                End If
                            Case 3  ' **** Richtung "left" 
                                ' For a move to the left the gap from the candidate's right edge
                                ' to the current left edge is doubled: current X = 100 and a
                                ' candidate with X = 40, W = 50 give 2 * 10 = 20, and centre lines
                                ' at 110 and 130 add 20 for a score of 40.
                                Dim L As Integer = (m_FeldEingabe.X - FeldR.X - FeldR.W) * 2
                                Dim T As Integer = FeldR.Y + CInt(FeldR.H / 2)
                                If T < y Then
                                    eingabeLTR = L + (y - T)
                                Else
                                    eingabeLTR = L + (T - y)
                                End If
                            Case 4
                                Dim L As Integer = (m_FeldEingabe.Y - FeldR.Y - FeldR.H) * 2
                                Dim T As Integer = FeldR.X + CInt(FeldR.W / 2)
                                If T < y Then
                                    eingabeLTR = L + (y - T)
                                Else
                                    eingabeLTR = L + (T - y)
                                End If
                        End Select
                        ' The first candidate seeds the best score, and later ones replace it only
                        ' when strictly lower, so on equal scores the earlier list entry stays.
                        If ltr = -1 Then
                            ltr = eingabeLTR
                            x = FeldR.NR

                        End If
                        If eingabeLTR < ltr Then
                            ltr = eingabeLTR
                            x = FeldR.NR
                        End If
                    End If
                Next

                ' When no candidate was scored, the current field index is returned, as in the
                ' early exit for fewer than two fields.
                If x = -1 Then
                    Feld_Move_Cursor = AktuellesEingabeFeld
                Else
                    Feld_Move_Cursor = x
                End If
            End If
        Catch ex As Exception
            ' Any exception ends the search silently. The function then returns the current field
            ' number, or 0 when no field is current, so that an arrow key picks the first field.
            Dim msg As String = ex.ToString
            msg = msg
            ' Nothing is assigned when no field is current, so the function's default value 0 is
            ' returned.
            If AktuellesEingabeFeld_FeldNummer > -1 Then Feld_Move_Cursor = AktuellesEingabeFeld_FeldNummer
        End Try
    End Function


End Class
