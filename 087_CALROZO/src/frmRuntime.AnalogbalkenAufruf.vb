' Builds the runtime WinForms controls of frmRuntime from stored CControl definition records:
' analog bars, form colour switches, call buttons and menu switches. Each builder copies position,
' size, layer and effects, fills PVADR address records from the numbered address fields, and turns
' stored colour integers into opaque colours. It then attaches event handlers and adds the control
' to Me.Controls. The builders share form state: m_Hintergrundbild for pre-painting and
' backgrounds, hasTransparentControls, VorzeichnenFlag together with IsInLayer, and
' m_ProjectFolder for symbol images. The two background helpers hand out the form's background
' image for transparent drawing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports FB = FirebirdSql.Data.FirebirdClient
Imports Microsoft.VisualBasic.Compatibility
Imports Utility

Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates a CAnalogbalken from the definition, adds it to the form and returns it. It wires
    ''' one value address and four more addresses, for minimum, maximum and the two limit values,
    ''' and sets the input behaviour from EinFeld.
    ''' </summary>
    Public Function AnalogbalkenHinzufügen(ByVal ctl As CControl) As System.Windows.Forms.Control
        Dim c As CAnalogbalken
        c = New CAnalogbalken
        c.LayerNR = ctl.LayerNR
        c.Effects = ctl.Effect
        ' InfoText is a 16-bit number made from two byte fields, with TextPara(5) as the high
        ' byte. For example, TextPara(5) = 2 and TextPara(4) = 10 give 2 * 256 + 10 = 522.
        c.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        ' Bit &H40 of TextPara(0) is the transparency flag. For example, the value 192 (&HC0) has
        ' this bit set and gives True.
        c.Transparent = CBool(ctl.TextPara(0) And CLng(64))
        c.Feldnummer = ctl.FeldNum
        c.Feldname = ctl.FeldNam.Trim
        c.Location = New System.Drawing.Point(CInt(ctl.Position1), CInt(ctl.Position2))
        c.Size = New System.Drawing.Size(CInt(ctl.Position3), CInt(ctl.Position4))

        ' Each PVADR takes the same five parts from the record: GR, PV, Offset, BitAnzahl and an
        ' array index. Only the value address takes its index from BildOffset_Array. The other
        ' four each have their own array index field.
        Dim _PVADResse As PVADR
        Dim _MinAdresse As PVADR
        Dim _MaxAdresse As PVADR
        Dim _MinGWAdresse As PVADR
        Dim _MaxGWAdresse As PVADR

        Dim lngGrafikFarbe As Integer
        c.Passwort = ctl.Passwort
        c.FüNull = ctl.FüNull
        c.Winkel = ctl.Winkel

        _PVADResse = New PVADR
        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array

        _MinAdresse = New PVADR
        _MaxAdresse = New PVADR
        _MinGWAdresse = New PVADR
        _MaxGWAdresse = New PVADR

        _MinAdresse.GR = ctl.MinAdr1
        _MinAdresse.PV = ctl.MinAdr2
        _MinAdresse.Offset = ctl.MinAdr3
        _MinAdresse.BitAnzahl = ctl.MinAdr4
        _MinAdresse.ArrayIndex = ctl.MinArrayIndex

        _MaxAdresse.GR = ctl.MaxAdr1
        _MaxAdresse.PV = ctl.MaxAdr2
        _MaxAdresse.Offset = ctl.MaxAdr3
        _MaxAdresse.BitAnzahl = ctl.MaxAdr4
        _MaxAdresse.ArrayIndex = ctl.MaxArrayIndex

        _MinGWAdresse.GR = ctl.MinGrenz1
        _MinGWAdresse.PV = ctl.MinGrenz2
        _MinGWAdresse.Offset = ctl.MinGrenz3
        _MinGWAdresse.BitAnzahl = ctl.MinGrenz4
        _MinGWAdresse.ArrayIndex = ctl.MinGWArrayIndex

        _MaxGWAdresse.GR = ctl.MaxGrenz1
        _MaxGWAdresse.PV = ctl.MaxGrenz2
        _MaxGWAdresse.Offset = ctl.MaxGrenz3
        _MaxGWAdresse.BitAnzahl = ctl.MaxGrenz4
        _MaxGWAdresse.ArrayIndex = ctl.MaxGWArrayIndex

        c.PVADResse = _PVADResse
        c.MinAdresse = _MinAdresse
        c.MaxAdresse = _MaxAdresse
        c.MinGWAdresse = _MinGWAdresse
        c.MaxGWAdresse = _MaxGWAdresse

        ' Farbwahl(0) to (2) become the three background colours and Farbwahl(3) to (5) the three
        ' foreground colours. Each integer goes through Red, Green and Blue and is rebuilt with
        ' Color.FromArgb, so alpha is always 255 and the colour is opaque.
        lngGrafikFarbe = ctl.Farbwahl(0)
        c.Hintergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(1)
        c.Hintergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(2)
        c.Hintergrundfarben(2) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(3)
        c.Vordergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(4)
        c.Vordergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(5)
        c.Vordergrundfarben(2) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        c.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        c.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        c.Darstellung_3D = CBool(ctl.D3Darst)
        ' The scaling factor is parsed from the formula text. A result of 0, for example from a
        ' blank formula, is replaced by 1 so that the scaled value is never forced to zero.
        c.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If c.Faktor = 0 Then c.Faktor = 1
        c.Offset = ctl.Offset
        ' TextVote slots are reused for bar settings here: slot 0 is the step width, slot 6
        ' switches the secondary address calculation (only the exact value 1 enables it), and slot
        ' 7 selects the display mode.
        c.StepWidth = ctl.TextVote(0)
        c.IndicateMinMax = (ctl.Nachkomma <> 0)
        c.NebenAdressenBerechnung = False
        If ctl.TextVote(6) = 1 Then c.NebenAdressenBerechnung = True
        c.Darstellung = ctl.TextVote(7)
        c.FieldgroupableBlocked = CBool(ctl.FieldGroupableBlocked)
        ' EinFeld = 0 makes the bar display-only. EinFeld = 1 makes it clickable through
        ' Analog_Click and leaves Grip at its default. Any higher value becomes a grip type of
        ' EinFeld - 1; for example, EinFeld = 4 gives Grip = 3.
        If ctl.EinFeld = 0 Then
            c.Eingabefeld = False
            c.Grip = 0
        Else
            c.Eingabefeld = True
            If ctl.EinFeld = 1 Then
                AddHandler c.Click, AddressOf Analog_Click
            Else
                c.Grip = ctl.EinFeld - 1
            End If
            ' Grip types 7, 8 and 9 (EinFeld 8 to 10) force transparency even when bit &H40 was
            ' not set. This check must stay before the hasTransparentControls update below so that
            ' these bars are counted.
            Select Case c.Grip
                Case 7, 8, 9
                    c.Transparent = True
            End Select
        End If
        c.Rounded = ctl.Rounded
        c.ArrayItem = ctl.BildOffset_Array
        ' hasTransparentControls is only ever set to True here, never cleared, so one transparent
        ' control marks the whole form.
        If c.Transparent Then hasTransparentControls = True
        c.Aktualisieren()

        ' The background is pre-painted only when pre-drawing is on, the layer is active and the
        ' bar is not rounded. Both operands of And are always evaluated, so IsInLayer runs even
        ' when VorzeichnenFlag is False.
        If (VorzeichnenFlag And IsInLayer(ctl.LayerNR)) And c.Rounded = 0 Then c.PaintParent(m_Hintergrundbild)
        Me.Controls.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Converts the control's form coordinates to background-image coordinates by subtracting the
    ''' status bar offset from Top. For example, Top = 120 with an offset of 20 gives a rectangle
    ''' starting at Y = 100.
    ''' </summary>
    Public Function GetTransparentBackground4Control(ByRef c As System.Windows.Forms.Control) As Bitmap
        Return Me.GetTransparentBackground(New Rectangle(c.Left, c.Top - Me.m_statusLeisteOffset, c.Width, c.Height))
    End Function

    ''' <summary>
    ''' Returns the whole background bitmap, not a crop. The rectangle is used only to require a
    ''' positive width and height. Nothing is returned when there is no background image or the size
    ''' is zero or negative, and any exception is swallowed and also gives Nothing.
    ''' </summary>
    Private Function GetTransparentBackground(ByVal srcRect As Rectangle) As Bitmap
        Dim resultBmp As Bitmap = Nothing
        Try
            If Not Me.m_Hintergrundbild Is Nothing Then
                If srcRect.Width > 0 AndAlso srcRect.Height > 0 Then
                    Return m_Hintergrundbild
                End If
            End If
        Catch
        End Try
        Return resultBmp
    End Function

    ''' <summary>
    ''' Creates a CFormFarbschalter with a value address plus minimum and maximum addresses and
    ''' sixteen fill colours, and hooks its Füllen event to OnFüllen.
    ''' </summary>
    Private Function FormFarbschalterHinzufügen(ByVal ctl As CControl) As System.Windows.Forms.Control
        Dim c As New CFormFarbschalter
        Dim lngGrafikFarbe As Integer

        c.LayerNR = ctl.LayerNR
        c.Feldnummer = ctl.FeldNum

        Dim _PVADResse, _MinAdresse, _MaxAdresse As PVADR
        _PVADResse = New PVADR
        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array
        _MinAdresse = New PVADR
        _MaxAdresse = New PVADR
        _MinAdresse.GR = ctl.MinAdr1
        _MinAdresse.PV = ctl.MinAdr2
        _MinAdresse.Offset = ctl.MinAdr3
        _MinAdresse.BitAnzahl = ctl.MinAdr4
        _MinAdresse.ArrayIndex = ctl.MinArrayIndex
        _MaxAdresse.GR = ctl.MaxAdr1
        _MaxAdresse.PV = ctl.MaxAdr2
        _MaxAdresse.Offset = ctl.MaxAdr3
        _MaxAdresse.BitAnzahl = ctl.MaxAdr4
        _MaxAdresse.ArrayIndex = ctl.MaxArrayIndex
        c.PVADResse = _PVADResse
        c.MinAdresse = _MinAdresse
        c.MaxAdresse = _MaxAdresse


        ' This control takes only a position through X and Y. Position3 and Position4 are not used
        ' for size here, unlike the other builders.
        c.X = ctl.Position1
        c.Y = ctl.Position2
        ' All sixteen Farbwahl entries map one-to-one to Füllfarben(0) to (15) and are converted
        ' to opaque colours in the same way as elsewhere.
        lngGrafikFarbe = ctl.Farbwahl(0)
        c.Füllfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))

        lngGrafikFarbe = ctl.Farbwahl(1)
        c.Füllfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(2)
        c.Füllfarben(2) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(3)
        c.Füllfarben(3) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(4)
        c.Füllfarben(4) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(5)
        c.Füllfarben(5) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(6)
        c.Füllfarben(6) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(7)
        c.Füllfarben(7) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(8)
        c.Füllfarben(8) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(9)
        c.Füllfarben(9) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(10)
        c.Füllfarben(10) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(11)
        c.Füllfarben(11) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(12)
        c.Füllfarben(12) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(13)
        c.Füllfarben(13) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(14)
        c.Füllfarben(14) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(15)
        c.Füllfarben(15) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        ' As for the analog bar, a parsed factor of 0 is replaced by 1.
        c.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If c.Faktor = 0 Then c.Faktor = 1

        c.Offset = ctl.Offset
        c.ArrayItem = ctl.BildOffset_Array
        ' The pixel data is looked up by field number, so Feldnummer must be set before this call.
        c.Pixel = GetPixelData(c.Feldnummer)

        ' Unlike the other builders, this control is added to Controls first. It then receives the
        ' background image and is refreshed, and NeedUpdate is set afterwards.
        Me.Controls.Add(c)
        c.SetzeHintergrundbild(Me.m_Hintergrundbild)
        c.Aktualisieren()
        c.NeedUpdate = True
        AddHandler c.Füllen, AddressOf OnFüllen
        Return c

    End Function

    ''' <summary>
    ''' Creates a CAufruf button in either symbol or text mode, adds it to the form and attaches the
    ''' handler chosen by Funktion. A Funktion value not listed in the Select Case gets no handler.
    ''' </summary>
    Private Function AufrufHinzufügen(ByVal ctl As CControl, ByVal Funktion As AufrufFunktion, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Dim c As CAufruf

        c = New CAufruf
        c.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        ' FieldFontEx is taken from the definition only when it exists and has elements. Otherwise
        ' the control keeps its own value.
        If ctl.FieldFontEx Is Nothing Then
            'do nothing
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim c.FieldFontEx(ctl.FieldFontEx.Length)
                c.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        c.Feldnummer = ctl.FeldNum
        c.Feldname = ctl.FeldNam.Trim
        c.Location = New System.Drawing.Point(CInt(ctl.Position1), CInt(ctl.Position2))
        c.Size = New System.Drawing.Size(CInt(ctl.Position3), CInt(ctl.Position4))
        c.Passwort = ctl.Passwort

        'nur bei Textsettings(TextPara0) die Winkelinfo übernehmen
        If ctl.TextPara(0) And 128 Then
            'Winkel für Symbole wird woanders gesetzt
        Else
            ' The text angle from TextPara(3) applies only in text mode. When bit &H80 of
            ' TextPara(0) is set, the symbol image file chosen by Winkel carries the angle
            ' instead.
            c.TextWinkel = ctl.TextPara(3)
        End If
        ' Bit &H40 of TextPara(0) makes the button transparent and marks the form as having
        ' transparent controls.
        If ctl.TextPara(0) And 64 Then
            c.Transparent = True
            hasTransparentControls = True
        End If
        c.LayerNR = ctl.LayerNR
        c.Effects = ctl.Effect

        Dim _PVADResse As PVADR
        Dim lngGrafikFarbe As Integer
        _PVADResse = New PVADR
        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array
        c.PVADResse = _PVADResse
        ' The current process value is read once at creation time through LesePVA and stored as an
        ' Integer.
        c.PVWert = CInt(LesePVA(c.PVADResse))

        ' Only four colours are used here: Farbwahl(0) and (1) for background, and (2) and (3) for
        ' foreground.
        lngGrafikFarbe = ctl.Farbwahl(0)
        c.Hintergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))

        lngGrafikFarbe = ctl.Farbwahl(1)
        c.Hintergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(2)
        c.Vordergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(3)
        c.Vordergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        c.Darstellung_3D = (ctl.D3Darst <> 0)
        c.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        c.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        c.Textparameter(0) = ctl.TextPara(0)
        c.Textparameter(1) = ctl.TextPara(1)
        c.Textparameter(2) = ctl.TextPara(2)

        ' Bit &H80 of the copied first text parameter selects symbol mode, which loads PNG images
        ' in place of field texts.
        If c.Textparameter(0) And &H80 Then
            'Symbol(e) anzeigen (als Symbol in Textparameter0)
            c.AlsSymbol = True

            'Winkel berechnen
            Dim degrees As String = ""
            ' Winkel 1, 2 and 3 add the suffix _90, _180 or _270 to the file name. Any other
            ' value, including 0, gives the unrotated image.
            Select Case ctl.Winkel
                Case 1
                    degrees = "_90"
                Case 2
                    degrees = "_180"
                Case 3
                    degrees = "_270"
            End Select

            Dim i, j As Integer
            ' One image is loaded for each slot in Symbole. The matching TextVote entry encodes a
            ' folder number in the hundreds and a file number in the remainder. An entry of -1
            ' means the slot is undefined and is skipped.
            For i = 0 To c.Symbole.Length - 1
                j = ctl.TextVote(i) Mod 100
                Dim k As Integer = ctl.TextVote(i) \ 100
                If ctl.TextVote(i) = -1 Then
                    ' do nothing . Symbol Nummer wurde nicht definiert
                    Continue For
                End If

                Dim mySymbolFile As String = ""
                ' For example, TextVote = 1205 with Winkel = 2 gives folder 12 and file 05, that
                ' is VISSYMBO\12\05_180.png under the project folder. No separator is inserted
                ' after m_ProjectFolder, so that path must already end with one.
                mySymbolFile = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & k.ToString("D2") & IO.Path.DirectorySeparatorChar & j.ToString("D2") & degrees & ".png"

                c.Symbole(i) = GetSymbolFromCache(mySymbolFile)

            Next
        Else
            c.AlsSymbol = False

            ' Project files above this editor version store the text alignment in Nachkomma. Older
            ' projects always get alignment 1.
            If Projekt.ProjektEditorVersion > 184680449 Then
                c.Ausrichtung = ctl.Nachkomma
            Else
                c.Ausrichtung = 1
            End If
            ' Only the first two TextVote entries are field text numbers for a call button. Zero
            ' or negative entries leave the control's default text.
            For i As Integer = 0 To 1
                Dim Feldtext As Integer = ctl.TextVote(i)
                If Feldtext > 0 Then c.iFeldtexte(i) = Feldtext
            Next

        End If

        c.Sprache = Projekt.AktuelleSprache

        'Rounded
        c.Rounded = ctl.Rounded
        c.Eingabefeld = True
        ' A non-blank formula is appended to the call string untrimmed, so any spaces inside or
        ' around it are kept.
        c.Aufruf = ctl.Aufruf
        If Not ctl.Formel.Trim = "" Then
            c.Aufruf &= ctl.Formel
        End If


        ' Unlike the analog bar, the background here is pre-painted whatever the Rounded setting
        ' is.
        If (VorzeichnenFlag And IsInLayer(ctl.LayerNR)) Then c.PaintParent(m_Hintergrundbild)
        Me.Controls.Add(c)
        ' The handler is attached after the control is added. DBReport and Meldestatistik also
        ' override any alignment set above with 1.
        Select Case Funktion
            Case AufrufFunktion.ProgrammAufruf
                AddHandler c.OnAufruf, AddressOf OnProgrammAufruf
            Case AufrufFunktion.TextReport
                AddHandler c.OnAufruf, AddressOf OnTextReport
            Case AufrufFunktion.DBReport
                AddHandler c.OnAufruf, AddressOf OnDBReport
                c.Ausrichtung = 1
            Case AufrufFunktion.Meldestatistik
                AddHandler c.OnAufruf, AddressOf OnMeldestatistik
                c.Ausrichtung = 1
        End Select

        Return c
    End Function

    ''' <summary>
    ''' Creates a CMenüSchalter with up to eight states, each with its own colours and symbol or
    ''' text. It also parses the image offset target from the formula. When Protokollfeld is True
    ''' the control is configured and returned but not painted, refreshed, added or wired.
    ''' </summary>
    Public Function MenüSchalterHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control

        Dim MenüSChalter As New CMenüSchalter
        Dim MaxNum As Integer

        'Infotext zuerst setzen,da bereits beim setzen der Position ein Neuzeichnen erfolgt
        'und somit der InfoText schon gesetzt sein muss.
        MenüSChalter.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)

        ' FieldFontEx is copied only when the definition has a non-empty array.
        If ctl.FieldFontEx Is Nothing Then
            'do nothing
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim MenüSChalter.FieldFontEx(ctl.FieldFontEx.Length)
                MenüSChalter.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        MenüSChalter.LayerNR = ctl.LayerNR
        MenüSChalter.Effects = ctl.Effect
        MenüSChalter.Feldnummer = ctl.FeldNum
        MenüSChalter.Feldname = ctl.FeldNam.Trim

        MenüSChalter.Location = New System.Drawing.Point(CInt(ctl.Position1), CInt(ctl.Position2))
        MenüSChalter.Size = New System.Drawing.Size(CInt(ctl.Position3), CInt(ctl.Position4))
        MenüSChalter.Passwort = ctl.Passwort

        'nur bei Textsettings(TextPara0) die Winkelinfo übernehmen
        If ctl.TextPara(0) And 128 Then
            'Winkel für Symbole wird woanders gesetzt
        Else
            MenüSChalter.TextWinkel = ctl.TextPara(3)
        End If

        ' Bit &H40 of TextPara(0) sets transparency and the form-wide flag, as in the other
        ' builders.
        If ctl.TextPara(0) And 64 Then
            MenüSChalter.Transparent = True
            hasTransparentControls = True
        End If



        Dim _PVADResse As PVADR
        Dim lngGrafikFarbe As Integer
        _PVADResse = New PVADR
        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array
        MenüSChalter.PVADResse = _PVADResse

        ' Farbwahl(0) to (7) are the eight background colours and Farbwahl(8) to (15) the eight
        ' foreground colours, one pair per switch state.
        MenüSChalter.FüNull = ctl.FüNull
        lngGrafikFarbe = ctl.Farbwahl(0)
        MenüSChalter.Hintergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(1)
        MenüSChalter.Hintergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(2)
        MenüSChalter.Hintergrundfarben(2) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(3)
        MenüSChalter.Hintergrundfarben(3) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(4)
        MenüSChalter.Hintergrundfarben(4) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(5)
        MenüSChalter.Hintergrundfarben(5) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(6)
        MenüSChalter.Hintergrundfarben(6) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(7)
        MenüSChalter.Hintergrundfarben(7) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(8)
        MenüSChalter.Vordergrundfarben(0) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(9)
        MenüSChalter.Vordergrundfarben(1) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(10)
        MenüSChalter.Vordergrundfarben(2) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(11)
        MenüSChalter.Vordergrundfarben(3) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(12)
        MenüSChalter.Vordergrundfarben(4) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(13)
        MenüSChalter.Vordergrundfarben(5) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(14)
        MenüSChalter.Vordergrundfarben(6) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        lngGrafikFarbe = ctl.Farbwahl(15)
        MenüSChalter.Vordergrundfarben(7) = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))
        MenüSChalter.Darstellung_3D = (ctl.D3Darst <> 0)
        MenüSChalter.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        MenüSChalter.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        MenüSChalter.Textparameter(0) = ctl.TextPara(0)
        MenüSChalter.Textparameter(1) = ctl.TextPara(1)
        MenüSChalter.Textparameter(2) = ctl.TextPara(2)

        ' Symbol mode is chosen by bit &H80 of the first text parameter, as for call buttons.
        If MenüSChalter.Textparameter(0) And &H80 Then
            'Symbol anzeigen(als Symbol in textparameterp0)
            MenüSChalter.AlsSymbol = True
            MaxNum = 8
            ' The number of symbols follows the number of bits in the value address: BitAnzahl 0
            ' gives 1, 1 gives 2, 2 gives 4, and 3 or more is capped at 8.
            If MenüSChalter.PVADResse.BitAnzahl < 3 Then MaxNum = CInt(Math.Pow(2, MenüSChalter.PVADResse.BitAnzahl))

            'Winkel berechnen
            Dim degrees As String = ""
            Select Case ctl.Winkel
                Case 1
                    degrees = "_90"
                Case 2
                    degrees = "_180"
                Case 3
                    degrees = "_270"
            End Select

            Dim i, j As Integer
            ' Loads only the first MaxNum symbols. Slot numbers are decoded as hundreds for the
            ' folder and remainder for the file, and -1 entries are skipped.
            For i = 0 To MaxNum - 1
                j = ctl.TextVote(i) Mod 100
                Dim k As Integer = ctl.TextVote(i) \ 100
                If ctl.TextVote(i) = -1 Then
                    ' do nothing . Symbol Nummer wurde nicht definiert
                    Continue For
                End If

                Dim mySymbolFile As String = ""
                mySymbolFile = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & k.ToString("D2") & IO.Path.DirectorySeparatorChar & j.ToString("D2") & degrees & ".png"

                MenüSChalter.Symbole(i) = GetSymbolFromCache(mySymbolFile)

            Next
        Else
            MenüSChalter.AlsSymbol = False

            ' Newer project files take alignment from Nachkomma, and older ones use 1.
            If Projekt.ProjektEditorVersion > 184680449 Then
                MenüSChalter.Ausrichtung = ctl.Nachkomma
            Else
                MenüSChalter.Ausrichtung = 1
            End If

            ' All eight TextVote entries are field text numbers here. Only positive entries
            ' replace the defaults.
            For i As Integer = 0 To 7
                Dim Feldtext As Integer = ctl.TextVote(i)
                If Feldtext > 0 Then MenüSChalter.iFeldtexte(i) = Feldtext
            Next
        End If

        'Rounded
        MenüSChalter.Rounded = ctl.Rounded
        MenüSChalter.Aufruf = ctl.Aufruf
        MenüSChalter.Eingabefeld = True
        ' CByte accepts only 0 to 255, so a larger stored GR or PV offset makes this conversion
        ' throw.
        MenüSChalter.Bild_Offset_GR = CByte(ctl.BildOffset_GR)
        MenüSChalter.Bild_Offset_PV = CByte(ctl.BildOffset_PV)
        MenüSChalter.Bild_Offset_Array = ctl.BildOffset_Array
        'set BildOffset variables

        Dim formeltext As String
        formeltext = ctl.Formel
        'text is format [station];[datenbereich];[adresse]
        If formeltext.Trim.Length > 0 Then
            Dim splittedText() As String
            ' The formula holds "station;data area;offset". Missing trailing parts leave those
            ' properties unchanged, parts beyond the third are ignored, and the pieces are not
            ' trimmed. For example, "3;DB" sets only station "3" and data area "DB".
            splittedText = Split(formeltext, ";")
            If splittedText.Length > 0 Then
                MenüSChalter.Bild_Offset_Station = splittedText(0)
                If splittedText.Length > 1 Then
                    MenüSChalter.Bild_Offset_Datenbereich = splittedText(1)
                    If splittedText.Length > 2 Then
                        MenüSChalter.Bild_Offset_Offset = splittedText(2)

                    End If
                End If
            End If
        End If

        ' The control is pre-painted and refreshed before it is added, and the click handler is
        ' attached last.
        If Not Protokollfeld Then
            If (VorzeichnenFlag And IsInLayer(ctl.LayerNR)) Then MenüSChalter.PaintParent(m_Hintergrundbild)
            MenüSChalter.Aktualisieren()
            Me.Controls.Add(MenüSChalter)
            ' Eingabefeld is set to True again after the control is added to the form.
            MenüSChalter.Eingabefeld = True
            AddHandler MenüSChalter.MenüClick, AddressOf MenüSchalter_Click
        End If


        Return MenüSChalter
    End Function
End Class
