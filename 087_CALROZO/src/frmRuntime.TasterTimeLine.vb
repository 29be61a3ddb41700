' Builds the runtime form's input controls (push buttons, time lines, protocol blocks and decimal
' fields) from CControl layout records. Each builder copies position, size, fonts, colour table
' and process-value addresses from the record, reusing several record fields for type-specific
' meanings. Unless Protokollfeld is True, the builder attaches the control to the form and wires
' its click handler; decimal fields and button controls also pre-paint the background image when
' VorzeichnenFlag is set and the layer is active. The gm field is shared across time-line clicks
' to suppress dialogs reopened within one second, and two small helpers set status-bar flags.
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    'Uhrzeit Letzter Tastendruck um verzögerte Eingabe zu realisieren
    Dim gm As Date

    ''' <summary>
    ''' Returns the configured CTaster, or Nothing after a message box if any step throws. With
    ''' Protokollfeld True the button is returned detached: it is not added to Controls, has no
    ''' click handler and Aktualisieren is not called.
    ''' </summary>
    Public Function TasterHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Try
            Dim Farbe As Integer
            Dim Taster As New CTaster
            Dim ImageName As String
            Dim SymbolPfad As String
            Dim Bildnummer As Integer
            Dim VoteBei As Integer
            Dim Index As Integer

            ' InfoText combines two bytes, with TextPara(5) high and TextPara(4) low; for example
            ' 1 and 44 give 1*256+44 = 300.
            Taster.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)

            ' The extended font data is taken only when the record has a non-empty array;
            ' otherwise the button keeps its own default.
            If ctl.FieldFontEx Is Nothing Then
            ElseIf ctl.FieldFontEx.Length > 0 Then
                ReDim Taster.FieldFontEx(ctl.FieldFontEx.Length)
                Taster.FieldFontEx = ctl.FieldFontEx
            End If
            Taster.LayerNR = ctl.LayerNR
            Taster.Effects = ctl.Effect
            Taster.Feldnummer = ctl.FeldNum
            Taster.Feldname = ctl.FeldNam.Trim
            Taster.FüNull = ctl.FüNull
            Taster.Passwort = ctl.Passwort

            ' Bit &H80 of TextPara(0) selects symbol mode (see the later branch), and a text angle
            ' is read only when that bit is clear.
            If (ctl.TextPara(0) And &H80) <> 0 Then
            Else
                Taster.TextWinkel = ctl.TextPara(3)
            End If
            ' Poginal carries the main process-value address from the Adresse fields; Puntere is
            ' filled from the MinGrenz fields and becomes the display address.
            Dim Poginal As New PVADR
            Dim Puntere As New PVADR

            Poginal.GR = ctl.Adresse1
            Poginal.PV = ctl.Adresse2
            Poginal.Offset = ctl.Adresse3
            Poginal.BitAnzahl = ctl.Adresse4
            Poginal.ArrayIndex = ctl.BildOffset_Array

            Puntere.GR = ctl.MinGrenz1
            Puntere.PV = ctl.MinGrenz2
            Puntere.Offset = ctl.MinGrenz3
            Puntere.BitAnzahl = ctl.MinGrenz4
            Puntere.ArrayIndex = ctl.MinGWArrayIndex

            Taster.PVADResse = Poginal
            Taster.PVAdresse_Darstellung = Puntere

            Taster.Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
            Taster.Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
            ' When the transparency bit &H40 is clear, Transparent keeps the button's default.
            ' When it is set, the form-wide hasTransparentControls flag is raised as well.
            If (ctl.TextPara(0) And &H40) <> 0 Then
                Taster.Transparent = (ctl.TextPara(0) And &H40) <> 0
                hasTransparentControls = True
            End If
            Taster.Eingabefeld = True
            Taster.Ausrichtung = ctl.Nachkomma

            ' Buttons reuse record fields: a non-zero EinFeld sets IgnoriereSelbstveriegelung and
            ' a non-zero Offset sets Inverted.
            Taster.IgnoriereSelbstveriegelung = ctl.EinFeld <> 0

            Taster.Inverted = ctl.Offset <> 0
            ' Farbwahl interleaves the colours: even indices 0..14 are the eight background
            ' colours and odd indices 1..15 the eight foreground colours. For example, state 3
            ' uses Farbwahl(6) and Farbwahl(7), each split by Red/Green/Blue into an opaque Color.
            Farbe = ctl.Farbwahl(0) 'Unselected
            Taster.Hintergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(2) 'selected 
            Taster.Hintergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(4) '3. 
            Taster.Hintergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(6) 'N/A
            Taster.Hintergrundfarben(3) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(8)
            Taster.Hintergrundfarben(4) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(10) 'Unselected
            Taster.Hintergrundfarben(5) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(12) 'selected 
            Taster.Hintergrundfarben(6) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(14) '3. 
            Taster.Hintergrundfarben(7) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

            Farbe = ctl.Farbwahl(1) 'Unselected
            Taster.Vordergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(3) 'selected 
            Taster.Vordergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(5) '3. 
            Taster.Vordergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(7) 'N/A
            Taster.Vordergrundfarben(3) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(9)
            Taster.Vordergrundfarben(4) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(11) 'Unselected
            Taster.Vordergrundfarben(5) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(13) 'selected 
            Taster.Vordergrundfarben(6) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
            Farbe = ctl.Farbwahl(15) '3. 
            Taster.Vordergrundfarben(7) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

            Taster.Darstellung_3D = ctl.D3Darst <> 0
            Taster.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            Taster.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

            Taster.Textparameter(0) = ctl.TextPara(0)
            Taster.Textparameter(1) = ctl.TextPara(1)
            Taster.Textparameter(2) = ctl.TextPara(2)
            ' Winkel values 1, 2 and 3 append _90, _180 or _270 to the symbol file name; any other
            ' value loads the unrotated image.
            ImageName = ""
            Select Case ctl.Winkel
                Case 1
                    ImageName = "_90"
                Case 2
                    ImageName = "_180"
                Case 3
                    ImageName = "_270"
            End Select

            If (Taster.Textparameter(0) And &H80) <> 0 Then

                Taster.AlsSymbol = True
                Try
                    Dim Bildindex As Integer
                    For Bildindex = 0 To 7
                        ' Each TextVote entry encodes folder and image as folder*100+image. For
                        ' example, 1234 gives VISSYMBO/12/34_90.png when Winkel is 1, with both
                        ' parts zero-padded to two digits. An entry of -1 leaves that slot empty.
                        Index = ctl.TextVote(Bildindex) Mod 100
                        VoteBei = ctl.TextVote(Bildindex) \ 100
                        If ctl.TextVote(Bildindex) = -1 Then

                        Else
                            SymbolPfad = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & VoteBei.ToString("D2") & IO.Path.DirectorySeparatorChar & Index.ToString("D2") & ImageName & ".png"
                            Taster.Symbole(Bildindex) = GetSymbolFromCache(SymbolPfad)
                        End If
                    Next Bildindex
                Catch ex As Exception
                    ' An exception in any slot stops loading the remaining slots and shows the
                    ' last folder:image pair. The button is still built with the symbols loaded so
                    ' far.
                    MsgBox(VoteBei.ToString & ":" & Index.ToString)
                End Try
            Else
                Taster.AlsSymbol = False
                ' In text mode, positive TextVote entries are stored as text numbers per state;
                ' zero or negative entries leave the slot unchanged.
                For Index = 0 To 7
                    Bildnummer = ctl.TextVote(Index)
                    If Bildnummer > 0 Then
                        Taster.iFeldtexte(Index) = Bildnummer
                    End If
                Next
            End If
            Taster.Sprache = Projekt.AktuelleSprache

            Taster.Rounded = ctl.Rounded
            Taster.ArrayItem = ctl.BildOffset_Array

            Taster.FieldgroupableBlocked = ctl.FieldGroupableBlocked <> 0
            If Not Protokollfeld Then
                Me.Controls.Add(Taster)
                AddHandler Taster.Click, AddressOf TasterClick
                Taster.Aktualisieren()
                ' And does not short-circuit, so IsInLayer is evaluated even when VorzeichnenFlag
                ' is False.
                If (VorzeichnenFlag And IsInLayer(ctl.LayerNR)) Then
                    Taster.PaintParent(m_Hintergrundbild)
                End If
            End If
            Return Taster
        Catch ex As Exception
            MsgBox("Error Taster hinzufügen" & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike the button builder, this has no outer Try, so exceptions reach the caller.
    ''' Aktualisieren and the background pre-paint run even for protocol use; only handler wiring
    ''' and adding to Controls depend on Protokollfeld.
    ''' </summary>
    Public Function TimeLineHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim TimeLine As New CTimeLine
        TimeLine.LayerNR = ctl.LayerNR
        TimeLine.Effects = ctl.Effect
        TimeLine.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        ' TextPara(0) flag bits: &H40 gives transparency, &H20 a grid and &H10 the current-time
        ' marker.
        TimeLine.Transparent = (ctl.TextPara(0) And &H40) <> 0
        TimeLine.Grid = (ctl.TextPara(0) And &H20) <> 0
        TimeLine.ShowActualTime = (ctl.TextPara(0) And &H10) <> 0
        TimeLine.Feldnummer = ctl.FeldNum
        TimeLine.Feldname = ctl.FeldNam.Trim
        TimeLine.Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
        TimeLine.Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
        TimeLine.Passwort = ctl.Passwort
        ' Record fields are reused here: FüNull gives the maximum number of switch points and
        ' Nachkomma the legend setting.
        TimeLine.MaxSchaltPunkte = ctl.FüNull
        TimeLine.Winkel = ctl.Winkel
        TimeLine.Legende = ctl.Nachkomma
        TimeLine.Effects = ctl.Effect
        If TimeLine.Transparent Then hasTransparentControls = True
        Dim aktivAdr As New PVADR
        aktivAdr.GR = ctl.Adresse1
        aktivAdr.PV = ctl.Adresse2
        aktivAdr.Offset = ctl.Adresse3
        aktivAdr.BitAnzahl = ctl.Adresse4
        aktivAdr.ArrayIndex = ctl.BildOffset_Array
        TimeLine.PVADResse = aktivAdr


        Dim AdrMax As New PVADR
        Dim AdrMin As New PVADR

        AdrMin.GR = ctl.MinAdr1
        AdrMin.PV = ctl.MinAdr2
        AdrMin.Offset = ctl.MinAdr3
        AdrMin.BitAnzahl = ctl.MinAdr4
        AdrMin.ArrayIndex = ctl.MinArrayIndex

        AdrMax.GR = ctl.MaxAdr1
        AdrMax.PV = ctl.MaxAdr2
        AdrMax.Offset = ctl.MaxAdr3
        AdrMax.BitAnzahl = ctl.MaxAdr4
        AdrMax.ArrayIndex = ctl.MaxArrayIndex

        TimeLine.MinAdresse = AdrMin
        TimeLine.MaxAdresse = AdrMax

        Dim bcol As Integer
        ' All 16 Farbwahl entries map one to one onto Farben, unlike the interleaved layout used
        ' for buttons.
        For CKTX As Integer = 0 To 15
            bcol = ctl.Farbwahl(CKTX)
            TimeLine.Farben(CKTX) = Color.FromArgb(Red(bcol), Green(bcol), Blue(bcol))
        Next
        TimeLine.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        TimeLine.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        TimeLine.Textparameter(0) = ctl.TextPara(0)
        TimeLine.Textparameter(1) = ctl.TextPara(1)
        TimeLine.Textparameter(2) = ctl.TextPara(2)
        Dim Num As Integer
        For Index As Integer = 0 To 7
            Num = ctl.TextVote(Index)
            If Num > 0 Then
                TimeLine.iFeldtexte(Index) = Num
            End If
        Next
        TimeLine.Darstellung_3D = ctl.D3Darst <> 0

        ' A factor of zero would wipe out every scaled value, so it is replaced by 1.
        TimeLine.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If TimeLine.Faktor = 0 Then TimeLine.Faktor = 1
        TimeLine.Offset = ctl.Offset
        TimeLine.Rounded = ctl.Rounded
        TimeLine.InputMethod = ctl.EinFeld
        ' Eingabefeld is set only for a positive EinFeld; zero or negative values keep the
        ' default, while InputMethod always receives the raw value.
        If ctl.EinFeld > 0 Then TimeLine.Eingabefeld = True

        TimeLine.ArrayItem = ctl.BildOffset_Array

        Try
            ' A numeric Aufruf becomes TextBezeichnung. Text that CInt cannot convert throws, and
            ' the empty Catch leaves the default in place.
            If Not ctl.Aufruf Is Nothing AndAlso ctl.Aufruf.Length > 0 Then
                TimeLine.TextBezeichnung = CInt(ctl.Aufruf)
            End If
        Catch ex As Exception

        End Try

        TimeLine.Aktualisieren()
        ' Only non-rounded time lines (Rounded = 0) get the background pre-paint.
        If (VorzeichnenFlag And IsInLayer(ctl.LayerNR) And TimeLine.Rounded = 0) Then
            TimeLine.PaintParent(m_Hintergrundbild)
        End If

        If Not Protokollfeld Then
            AddHandler TimeLine.Click, AddressOf TimeLine_Click
            Me.Controls.Add(TimeLine)
        End If
        Return TimeLine
    End Function

    ''' <summary>
    ''' KeyStateTimer is paused while the click is handled, and a dialog opens only when the control
    ''' has set DialogZeigen. The flag is cleared first, so one request opens at most one dialog. A
    ''' request less than one second after the previous dialog is dropped: with gm at 10:00:00.0, a
    ''' request at 10:00:00.6 gives 0.6 s and shows nothing. gm is stamped after ShowFormInput
    ''' returns.
    ''' </summary>
    Public Sub TimeLine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        KeyStateTimer.Enabled = False
        Dim TimeLine As CTimeLine = CType(sender, CTimeLine)
        If TimeLine.DialogZeigen Then
            TimeLine.DialogZeigen = False
            Dim Zeit As TimeSpan = Now - gm
            If Zeit.TotalSeconds < 1 Then
                ' The timer must be re-enabled on this early exit as well, or it would stay off
                ' after a suppressed click.
                KeyStateTimer.Enabled = True
                Return
            End If

            TimeLine.ShowFormInput(-1, TimeLine.DialogX, TimeLine.DialogY)
            gm = Now
        End If
        KeyStateTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Stops blinking in every case; only Grau = True (no alarm left) also clears MeldungStehtAn,
    ''' which hides the status bar; False leaves its visibility unchanged.
    ''' </summary>
    Public Sub MSEntwarnung(ByVal Grau As Boolean)
        m_statusleiste.Blinken = False
        m_statusleiste.Grau = Grau
        If Grau Then
            m_statusleiste.MeldungStehtAn = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the online error state directly into the status bar's error flag.
    ''' </summary>
    Public Sub onlineFehler(ByVal Anaus As Boolean)
        m_statusleiste.FehlerStehtAn = Anaus
    End Sub

    ''' <summary>
    ''' Minimal builder: no array index, colours or fonts are copied. The block is always added to
    ''' Controls, whatever Protokollfeld says, and no click handler is wired.
    ''' </summary>
    Private Function ProtokollBlockHinzuFügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Block As New cProtokollBlock
        Block.Feldnummer = ctl.FeldNum
        Block.Feldname = ctl.FeldNam.Trim
        Block.Passwort = ctl.Passwort
        Block.FüNull = ctl.FüNull
        Dim Adresse As New PVADR

        Adresse.GR = ctl.Adresse1
        Adresse.PV = ctl.Adresse2
        Adresse.Offset = ctl.Adresse3
        Adresse.BitAnzahl = ctl.Adresse4
        Block.PVADResse = Adresse
        Me.Controls.Add(Block)
        Return Block

    End Function
    ''' <summary>
    ''' Decimal fields carry five addresses: the value itself, a min/max range pair (MinAdr/MaxAdr)
    ''' and a limit pair (MinGrenz/MaxGrenz). Several TextVote slots are reused for layout settings.
    ''' </summary>
    Public Function DezimalfeldHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Dezimalfeld As New CDezimal
        Dim Farbe As Integer


        Dim s As String

        Dezimalfeld.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        Dezimalfeld.LayerNR = ctl.LayerNR
        Dezimalfeld.Effects = ctl.Effect

        Dezimalfeld.Feldnummer = ctl.FeldNum
        Dezimalfeld.Feldname = ctl.FeldNam.Trim
        Dezimalfeld.Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
        Dezimalfeld.Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
        Dezimalfeld.Passwort = ctl.Passwort
        ' TextVote(5) supplies the alignment here, and TextVote(7) later supplies the display
        ' mode.
        Dezimalfeld.Ausrichtung = ctl.TextVote(5)
        Dezimalfeld.NebenAdressenBerechnung = True
        ' Unlike buttons, transparency is read only in text mode, so a field with bit &H80 set
        ' never becomes transparent.
        If (ctl.TextPara(0) And &H80) <> 0 Then
        Else
            Dezimalfeld.TextWinkel = ctl.TextPara(3)
            Dezimalfeld.Transparent = (ctl.TextPara(0) And &H40) <> 0
            If Dezimalfeld.Transparent Then hasTransparentControls = True
        End If
        Dezimalfeld.FüNull = ctl.FüNull
        Dim aktivAdr As New PVADR
        aktivAdr.GR = ctl.Adresse1
        aktivAdr.PV = ctl.Adresse2
        aktivAdr.Offset = ctl.Adresse3
        aktivAdr.BitAnzahl = ctl.Adresse4
        aktivAdr.ArrayIndex = ctl.BildOffset_Array

        Dim AdrMin As New PVADR
        Dim AdrMax As New PVADR
        Dim AdrMinGW As New PVADR
        Dim AdrMaxGW As New PVADR
        AdrMin.GR = ctl.MinAdr1
        AdrMin.PV = ctl.MinAdr2
        AdrMin.Offset = ctl.MinAdr3
        AdrMin.BitAnzahl = ctl.MinAdr4
        AdrMin.ArrayIndex = ctl.MinArrayIndex

        AdrMax.GR = ctl.MaxAdr1
        AdrMax.PV = ctl.MaxAdr2
        AdrMax.Offset = ctl.MaxAdr3
        AdrMax.BitAnzahl = ctl.MaxAdr4
        AdrMax.ArrayIndex = ctl.MaxArrayIndex

        AdrMinGW.GR = ctl.MinGrenz1
        AdrMinGW.PV = ctl.MinGrenz2
        AdrMinGW.Offset = ctl.MinGrenz3
        AdrMinGW.BitAnzahl = ctl.MinGrenz4
        AdrMinGW.ArrayIndex = ctl.MinGWArrayIndex

        AdrMaxGW.GR = ctl.MaxGrenz1
        AdrMaxGW.PV = ctl.MaxGrenz2
        AdrMaxGW.Offset = ctl.MaxGrenz3
        AdrMaxGW.BitAnzahl = ctl.MaxGrenz4
        AdrMaxGW.ArrayIndex = ctl.MaxGWArrayIndex

        Dezimalfeld.PVADResse = aktivAdr
        Dezimalfeld.MinAdresse = AdrMin
        Dezimalfeld.MaxAdresse = AdrMax
        Dezimalfeld.MinGWAdresse = AdrMinGW
        Dezimalfeld.MaxGWAdresse = AdrMaxGW

        ' Decimal fields use a compact layout: Farbwahl 0..2 are the three background colours and
        ' 3..5 the three foreground colours.
        Farbe = ctl.Farbwahl(0) 'Unselected EBKK
        Dezimalfeld.Hintergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(1) 'selected EBKK
        Dezimalfeld.Hintergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(2) 'selected FBK
        Dezimalfeld.Hintergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(3) 'Unselected EBKK
        Dezimalfeld.Vordergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(4) 'selected EBKK
        Dezimalfeld.Vordergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(5) 'selected FBK
        Dezimalfeld.Vordergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

        Dezimalfeld.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Dezimalfeld.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        Dezimalfeld.Textparameter(0) = ctl.TextPara(0)
        Dezimalfeld.Textparameter(1) = ctl.TextPara(1)
        Dezimalfeld.Textparameter(2) = ctl.TextPara(2)

        Dezimalfeld.Nachkommastellen = ctl.Nachkomma
        ' A non-numeric Aufruf is swallowed here, leaving Vorkommastellen at its
        ' default while Einheit may already be set.
        Try

            ' Aufruf has the form "digits|unit". For "4|bar" the bar is at position 2, so Einheit
            ' becomes Right(s, 5-2) = "bar" and s becomes "4". A bar at position 1 is not split,
            ' because InStr must exceed 1.
            s = If(ctl.Aufruf, "").TrimEnd()
            If s.Length > 0 Then
                If InStr(1, s, "|") > 1 Then
                    Dezimalfeld.Einheit = Strings.Right(s, s.Length - InStr(1, s, "|"))
                    s = Strings.Left(s, InStr(1, s, "|") - 1)
                End If
            End If
            If s.Trim.Length > 0 Then Dezimalfeld.Vorkommastellen = CInt(s)

            ' The integer digits are clamped to 0..10, so "15" yields 10. An empty Aufruf yields
            ' 1.
            If Dezimalfeld.Vorkommastellen < 0 Then Dezimalfeld.Vorkommastellen = 0
            If Dezimalfeld.Vorkommastellen > 10 Then Dezimalfeld.Vorkommastellen = 10
            If s.Trim.Length = 0 Then Dezimalfeld.Vorkommastellen = 1
        Catch ex As Exception

        End Try
        ' As with time lines, a zero factor is replaced by 1 so scaling never zeroes the value.
        Dezimalfeld.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If Dezimalfeld.Faktor = 0 Then Dezimalfeld.Faktor = 1
        Dezimalfeld.Offset = ctl.Offset
        Dezimalfeld.Sprache = Projekt.AktuelleSprache
        Dezimalfeld.Eingabefeld = ctl.EinFeld <> 0
        Dezimalfeld.Funktion = ctl.Winkel
        Dezimalfeld.Darstellung = ctl.TextVote(7)
        Dezimalfeld.Darstellung_3D = ctl.D3Darst <> 0
        ' The value starts at 0 before the first Aktualisieren, so the field renders a defined
        ' number before any process data arrives.
        Dezimalfeld.Wert = 0
        Dezimalfeld.Rounded = ctl.Rounded
        Dezimalfeld.ArrayItem = ctl.BildOffset_Array
        Dezimalfeld.FieldgroupableBlocked = ctl.FieldGroupableBlocked <> 0
        Dezimalfeld.Aktualisieren()
        ' For protocol use, Aktualisieren has already run, but the field gets no click handler, no
        ' background pre-paint and no place in Controls.
        If Not Protokollfeld Then
            AddHandler Dezimalfeld.Click, AddressOf Dezimal_Click
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                Dezimalfeld.PaintParent(m_Hintergrundbild)
            End If

            Me.Controls.Add(Dezimalfeld)
        End If


        Return Dezimalfeld

    End Function

End Class
