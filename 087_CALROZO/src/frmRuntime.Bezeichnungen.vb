' Turns field descriptors (CControl) into what the runtime form shows. The Hinzufügen functions
' copy a descriptor's position, size, colours, fonts, text parameters and process addresses into a
' new CBildFormat, CMeldetext, CASCIIZeichenkette or CSchalter. Depending on the method and the
' Protokollfeld flag, that control is added to Me.Controls or only handed back to the caller.
' BezeichnungHinzufügen creates no control: it draws the label text straight onto m_Graphics, and
' RefreshLabels calls it for each htCtl entry whose Feldtyp is 30. The methods share form state:
' m_Hintergrundbild and VorzeichnenFlag for pre-painting, hasTransparentControls,
' m_labelFieldsWithStatus and Projekt.AktuelleSprache.
Imports VB = Microsoft.VisualBasic
Imports System.IntPtr
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Collections.Generic


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the rectangle from TextVote(4) to TextVote(7) rather than from Position1..4. A valid
    ''' rectangle gets BildFormatÄndern and is added to the form while still invisible. Any
    ''' exception returns Nothing.
    ''' </summary>
    Private Function BildFormatHinzufügen(ByVal ctl As CControl) As Control
        Dim BildFormat As New CBildFormat
        Dim Position_Left As Integer
        Dim Position_Top As Integer
        Dim Breite As Integer
        Dim Höhe As Integer

        BildFormatHinzufügen = Nothing

        Try
            Position_Left = ctl.TextVote(4)
            Position_Top = ctl.TextVote(5)
            Breite = ctl.TextVote(6)
            Höhe = ctl.TextVote(7)

            BildFormat.Left = Position_Left
            BildFormat.Top = Position_Top
            BildFormat.Width = Breite
            BildFormat.Height = Höhe
            BildFormat.LayerNR = ctl.LayerNR
            BildFormat.Feldnummer = ctl.FeldNum
            BildFormat.Feldname = ctl.FeldNam.Trim
            BildFormat.Location = New Point(Position_Left, Position_Top)
            BildFormat.Size = New Size(Breite, Höhe)
            BildFormat.Visible = False

            ' Or evaluates every comparison. A zero or off-screen size returns the control without
            ' adding it to the form or calling BildFormatÄndern. Example: Breite 2000 on a
            ' 1920-pixel-wide primary screen gives back an unattached control.
            If Breite = 0 Or Höhe = 0 Or Breite > Screen.PrimaryScreen.Bounds.Width Or Höhe > Screen.PrimaryScreen.Bounds.Height Then
                BildFormatHinzufügen = BildFormat
                Exit Function
            End If

            BildFormat.Visible = False

            ' BildFormatÄndern runs before the control joins Me.Controls, so its changes apply
            ' while the control is detached and hidden.
            BildFormatÄndern(BildFormat)
            Me.Controls.Add(BildFormat)
            BildFormatHinzufügen = BildFormat

        Catch
            BildFormatHinzufügen = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds a message-text control whose value, min/max and limit addresses all come from the
    ''' descriptor. With Protokollfeld True the control is only returned, not placed on the form.
    ''' </summary>
    Public Function MeldetextHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Meldetext As New CMeldetext
        Dim i As Integer
        Dim BA As PVADR
        Dim MinBA As PVADR
        Dim MaxBA As PVADR
        Dim MinGrenz As PVADR
        Dim MaxGrenz As PVADR

        ' InfoText is a 16-bit number: TextPara(5) is the high byte and TextPara(4) the low byte.
        ' Example: 1 and 44 give 300.
        Meldetext.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)

        If ctl.FieldFontEx Is Nothing Then
        Else
            ' The field font list is taken over only when the descriptor has entries. With Nothing
            ' or an empty array, Meldetext keeps its own FieldFontEx.
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Meldetext.FieldFontEx(ctl.FieldFontEx.Length)
                Meldetext.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        Meldetext.LayerNR = ctl.LayerNR
        Meldetext.Effects = ctl.Effect
        Meldetext.Feldnummer = ctl.FeldNum
        Meldetext.Feldname = ctl.FeldNam.Trim
        Meldetext.Location = New Point(ctl.Position1, ctl.Position2)
        Meldetext.Size = New Size(ctl.Position3, ctl.Position4)
        Meldetext.FüNull = ctl.FüNull
        ' If bit &H80 of TextPara(0) is set, angle and transparency are not taken over. Otherwise
        ' TextPara(3) is the text angle and bit &H40 marks transparency. This method only ever
        ' sets the form-wide hasTransparentControls flag, never clears it.
        If (ctl.TextPara(0) And &H80) <> 0 Then
        Else
            Meldetext.TextWinkel = ctl.TextPara(3)
            Meldetext.Transparent = (ctl.TextPara(0) And &H40) <> 0
            If Meldetext.Transparent Then
                hasTransparentControls = True
            End If
        End If
        Meldetext.NebenAdressenBerechnung = False
        ' Only the exact value 1 in TextVote(6) switches on the secondary address calculation. Any
        ' other value leaves it off.
        If ctl.TextVote(6) = 1 Then Meldetext.NebenAdressenBerechnung = True
        ' Five PVADR values are built the same way from four address parts plus an array index:
        ' value, minimum, maximum, lower limit and upper limit.
        BA.GR = ctl.Adresse1
        BA.PV = ctl.Adresse2
        BA.Offset = ctl.Adresse3
        BA.BitAnzahl = ctl.Adresse4
        BA.ArrayIndex = ctl.BildOffset_Array
        MinBA.GR = ctl.MinAdr1
        MinBA.PV = ctl.MinAdr2
        MinBA.Offset = ctl.MinAdr3
        MinBA.BitAnzahl = ctl.MinAdr4
        MinBA.ArrayIndex = ctl.MinArrayIndex
        MaxBA.GR = ctl.MaxAdr1
        MaxBA.PV = ctl.MaxAdr2
        MaxBA.Offset = ctl.MaxAdr3
        MaxBA.BitAnzahl = ctl.MaxAdr4
        MaxBA.ArrayIndex = ctl.MaxArrayIndex
        MinGrenz.GR = ctl.MinGrenz1
        MinGrenz.PV = ctl.MinGrenz2
        MinGrenz.Offset = ctl.MinGrenz3
        MinGrenz.BitAnzahl = ctl.MinGrenz4
        MinGrenz.ArrayIndex = ctl.MinGWArrayIndex
        MaxGrenz.GR = ctl.MaxGrenz1
        MaxGrenz.PV = ctl.MaxGrenz2
        MaxGrenz.Offset = ctl.MaxGrenz3
        MaxGrenz.BitAnzahl = ctl.MaxGrenz4
        MaxGrenz.ArrayIndex = ctl.MaxGWArrayIndex
        Meldetext.PVADResse = BA
        Meldetext.MinAdresse = MinBA
        Meldetext.MaxAdresse = MaxBA
        Meldetext.MinGWAdresse = MinGrenz
        Meldetext.MaxGWAdresse = MaxGrenz
        ' Farbwahl(0..2) become the three background colours and Farbwahl(3..5) the three
        ' foreground colours. Each integer is split with Red, Green and Blue into an opaque Color.
        i = ctl.Farbwahl(0)
        Meldetext.Hintergrundfarben(0) = Color.FromArgb(Red(i), Green(i), Blue(i))
        i = ctl.Farbwahl(1)
        Meldetext.Hintergrundfarben(1) = Color.FromArgb(Red(i), Green(i), Blue(i))
        i = ctl.Farbwahl(2)
        Meldetext.Hintergrundfarben(2) = Color.FromArgb(Red(i), Green(i), Blue(i))
        i = ctl.Farbwahl(3)
        Meldetext.Vordergrundfarben(0) = Color.FromArgb(Red(i), Green(i), Blue(i))
        i = ctl.Farbwahl(4)
        Meldetext.Vordergrundfarben(1) = Color.FromArgb(Red(i), Green(i), Blue(i))
        i = ctl.Farbwahl(5)
        Meldetext.Vordergrundfarben(2) = Color.FromArgb(Red(i), Green(i), Blue(i))
        ' The three font names, sizes and text parameters are copied slot by slot, so each
        ' descriptor array must have at least three entries.
        Meldetext.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Meldetext.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        Meldetext.Textparameter(0) = ctl.TextPara(0)
        Meldetext.Textparameter(1) = ctl.TextPara(1)
        Meldetext.Textparameter(2) = ctl.TextPara(2)
        Meldetext.Ausrichtung = ctl.Nachkomma
        ' A factor of 0 from ConvertString2Double is replaced by 1, so scaling never multiplies
        ' the value by zero.
        Meldetext.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If Meldetext.Faktor = 0 Then Meldetext.Faktor = 1
        Meldetext.Offset = ctl.Offset
        Meldetext.Darstellung_3D = (ctl.D3Darst <> 0)
        Meldetext.Rounded = ctl.Rounded
        Meldetext.ArrayItem = ctl.BildOffset_Array
        ' Pre-painting and adding to the form are skipped for protocol fields. Invalidate below
        ' still runs in both cases.
        If Protokollfeld = False Then
            ' And does not short-circuit, so IsInLayer is called even when VorzeichnenFlag is
            ' False. The parent background is painted only when both are true.
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                Meldetext.PaintParent(m_Hintergrundbild)
            End If
            Me.Controls.Add(Meldetext)
        End If
        Me.Invalidate()
        Return Meldetext
    End Function

    ''' <summary>
    ''' Unlike MeldetextHinzufügen, only the first colour pair and font slot are used, and the
    ''' address has no ArrayIndex; the array position goes to ArrayItem instead.
    ''' </summary>
    Public Function ASCIIZeichenketteHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim farbe As Integer
        Dim ASCIIText As New CASCIIZeichenkette
        Dim BA As PVADR

        ASCIIText.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        ASCIIText.Feldnummer = ctl.FeldNum
        ASCIIText.Feldname = ctl.FeldNam.Trim
        ASCIIText.Location = New Point(ctl.Position1, ctl.Position2)
        ASCIIText.Size = New Size(ctl.Position3, ctl.Position4)
        ASCIIText.Passwort = ctl.Passwort
        ASCIIText.LayerNR = ctl.LayerNR
        ASCIIText.Effects = ctl.Effect
        ASCIIText.TextWinkel = ctl.TextPara(3)
        ASCIIText.Transparent = (ctl.TextPara(0) And &H40) <> 0
        If ASCIIText.Transparent Then
            hasTransparentControls = True
        End If
        ASCIIText.AnzeigeModus = ctl.Winkel
        BA.GR = ctl.Adresse1
        BA.PV = ctl.Adresse2
        BA.Offset = ctl.Adresse3
        BA.BitAnzahl = ctl.Adresse4
        ASCIIText.PVADResse = BA
        farbe = ctl.Farbwahl(0)
        ASCIIText.Hintergrundfarbe = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(1)
        ASCIIText.Vordergrundfarbe = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        ASCIIText.Schriftart = ctl.Schrift(0)
        ASCIIText.Schriftgröße = ctl.TextHöhe(0)
        ASCIIText.Textparameter(0) = ctl.TextPara(0)
        ASCIIText.Darstellung_3D = (ctl.D3Darst <> 0)
        ASCIIText.Ausrichtung = ctl.Nachkomma
        ASCIIText.Eingabefeld = (ctl.EinFeld <> 0)
        ASCIIText.Rounded = ctl.Rounded
        ASCIIText.ArrayItem = ctl.BildOffset_Array
        If Protokollfeld = False Then
            ' Aktualisieren runs before pre-painting and before the control is added to the form,
            ' and only for non-protocol fields.
            ASCIIText.Aktualisieren()
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                ASCIIText.PaintParent(m_Hintergrundbild)
            End If
            Me.Controls.Add(ASCIIText)
        End If
        ' The click handler is attached whenever Eingabefeld is set, including for protocol fields
        ' that were never added to the form.
        If ASCIIText.Eingabefeld = True Then AddHandler ASCIIText.Click, AddressOf OnASCII_Click
        Return ASCIIText
    End Function

    ''' <summary>
    ''' Redraws every label descriptor (Feldtyp 30) in htCtl onto m_Graphics. It creates no
    ''' controls, so it must be called after the surface behind m_Graphics exists.
    ''' </summary>
    Public Sub RefreshLabels()
        Dim sLabel As CControl
        Dim en As IDictionaryEnumerator = htCtl.GetEnumerator
        While en.MoveNext
            sLabel = CType(en.Value, CControl)
            If sLabel.Feldtyp = 30 Then
                Call BezeichnungHinzufügen(sLabel)
            End If
        End While
    End Sub


    ''' <summary>
    ''' Draws a label's text directly into m_Graphics. It returns early for a non-zero text angle, a
    ''' switched-off layer, an invisible status or empty text. Font and brushes are released in
    ''' Finally on every path.
    ''' </summary>
    Public Sub BezeichnungHinzufügen(ByVal ctl As CControl)
        Dim x As Integer
        Dim y As Integer
        Dim s As String = Nothing
        Dim farbe As Integer
        Dim si As Integer
        Dim FontStyle_Renamed As FontStyle
        Dim fontE As String
        Dim fontA As Integer
        Dim myFont As Font = Nothing

        Dim foreBrush As SolidBrush = Nothing
        Dim textBrush As Brush = Nothing
        Dim ss() As String
        Dim ux As Single
        Dim uy As Single
        Dim teilf As Single
        Dim ws As Integer
        Dim br As String
        Dim v As SizeF
        Dim tr As Integer
        Dim tt As String

        Dim IsInvisible As Boolean
        Dim inactive As Boolean
        Dim LayerNum As Int32
        Dim LayerStatus As Int32
        Dim StatusLabel As CSteuerelement
        Dim i As Int32

        Try
            IsInvisible = False : inactive = False

            ' Only labels with angle 0 are drawn here. Any non-zero TextPara(3) leaves the label
            ' undrawn.
            If ctl.TextPara(3) = 0 Then
            Else
                Exit Sub
            End If

            ' The layer check applies only when the layer control word is 16 bits wide. Layer n is
            ' visible if bit 2^n of the word is set. Example: LayerNR 3 with status 8 is drawn;
            ' with status 4 it is hidden and the sub returns. Layer 0 always passes.
            If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                LayerStatus = VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert
                LayerNum = ctl.LayerNR
                If LayerNum > 0 Then
                    If CInt(LayerStatus And (2 ^ LayerNum)) > 0 Then
                        ctl.Visible = True
                    Else
                        ctl.Visible = False
                        Exit Sub
                    End If
                End If
            End If

            ' The first status entry whose Feldnummer matches decides. Inactive or
            ' DisabledAndInactive leads to the overlay below; Invisible suppresses drawing
            ' entirely.
            If Not m_labelFieldsWithStatus Is Nothing AndAlso m_labelFieldsWithStatus.Count > 0 Then
                For i = 0 To m_labelFieldsWithStatus.Count - 1
                    If Not m_labelFieldsWithStatus(i) Is Nothing Then
                        StatusLabel = m_labelFieldsWithStatus(i)
                        If StatusLabel.Feldnummer = ctl.FeldNum Then
                            inactive = If(StatusLabel.Status.Inactive = True OrElse StatusLabel.Status.DisabledAndInactive = True, True, False)
                            IsInvisible = StatusLabel.Status.Invisible
                            Exit For
                        End If
                        StatusLabel = Nothing
                    End If
                Next
            End If

            If IsInvisible Then Exit Sub
            ' TextVote(0) is the text number and is looked up for language AktuelleSprache+1. A
            ' number of 0 or less, or a blank text, ends the sub.
            s = "" : si = ctl.TextVote(0)
            If si > 0 Then s = GetFieldtext(si, Projekt.AktuelleSprache + 1).Trim
            If s.Length < 1 Then Exit Sub
            ' si now changes meaning: from text number to language index for choosing the font
            ' slot.
            si = Projekt.AktuelleSprache

            ' With three or fewer extended fonts, the plain font slots are used, with the language
            ' clamped to 2. Bits of the text parameter: 1 bold, 2 italic, 4 strikeout, 8
            ' underline. Example: fontA 5 gives Bold and Strikeout.
            If ctl.FieldFontEx Is Nothing OrElse ctl.FieldFontEx.Length <= 3 Then


                If si > 2 Then si = 2
                FontStyle_Renamed = FontStyle.Regular
                fontA = ctl.TextPara(si)
                If (fontA And 1) <> 0 Then FontStyle_Renamed = FontStyle.Bold
                If (fontA And 2) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Italic
                If (fontA And 4) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Strikeout
                If (fontA And 8) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Underline
                myFont = New Font(ctl.Schrift(si), ctl.TextHöhe(si), FontStyle_Renamed)
            Else

                ' The extended font is indexed by language without clamping. Its name comes from
                ' glbFieldFontList via FontNR, and its style bits are decoded as in the branch
                ' above.
                If ctl.FieldFontEx.Length > 0 Then
                    fontE = glbFieldFontList(ctl.FieldFontEx(si).FontNR)

                    If (ctl.FieldFontEx(si).FontParameter And 1) <> 0 Then FontStyle_Renamed = FontStyle.Bold
                    If (ctl.FieldFontEx(si).FontParameter And 2) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Italic
                    If (ctl.FieldFontEx(si).FontParameter And 4) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Strikeout
                    If (ctl.FieldFontEx(si).FontParameter And 8) <> 0 Then FontStyle_Renamed = FontStyle_Renamed Or FontStyle.Underline
                    myFont = New Font(fontE, ctl.FieldFontEx(si).Fontsize, FontStyle_Renamed)
                    fontE = Nothing
                End If

            End If

            x = ctl.Position1
            y = ctl.Position2

            farbe = ctl.Farbwahl(0)
            textBrush = New SolidBrush(Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe)))
            If Not m_Graphics Is Nothing Then
                ux = 0
                uy = 0

                s = Trim(s)
                ' The wrap width in characters comes from the average character width. Example: 20
                ' characters measuring 100 pixels give 5 per character; Position3 80 then allows
                ' 16 characters per line.
                v = m_Graphics.MeasureString(s, myFont)
                teilf = v.Width / Len(s)
                ws = Convert.ToInt32(ctl.Position3 / teilf)
                tt = "|"
                ' The wrapped text is split on the same "|" passed to WordWrapped_String, so a "|"
                ' already in the label text also starts a new line.
                br = WordWrapped_String(s, ws, tt, True)
                ss = Split(br, tt)
                br = ""


                ' For several lines, each line is measured and placed separately. Nachkomma 1
                ' centres it, 2 right-aligns it, and any other value leaves ux at 0 (left).
                If UBound(ss) > 0 Then
                    For tr = 0 To UBound(ss)
                        v = m_Graphics.MeasureString(ss(tr), myFont)
                        Select Case ctl.Nachkomma
                            Case 1
                                ux = (ctl.Position3 / 2 - v.Width / 2)
                            Case 2
                                ux = ctl.Position3 - v.Width
                        End Select

                        ' A line is drawn only if its bottom stays within Position4. uy still
                        ' advances for lines that are skipped. Example: Position4 30 and line
                        ' height 14 draw lines at uy 0 and 15 but not at 30.
                        If y + uy + v.Height < y + ctl.Position4 + 1 Then
                            m_Graphics.DrawString(ss(tr), myFont, textBrush, x + ux, y + uy)
                        End If

                        uy = uy + v.Height + 1
                    Next
                Else

                    ' For a single line, alignment uses the width of the whole string, and the
                    ' text is drawn even if it is wider than Position3 or taller than Position4.
                    Select Case ctl.Nachkomma
                        Case 1
                            ux = (ctl.Position3 / 2 - v.Width / 2)
                            uy = 0
                        Case 2
                            ux = (ctl.Position3 - v.Width)
                            uy = 0
                    End Select

                    tt = s
                    v = m_Graphics.MeasureString(tt, myFont)
                    If v.Width > ctl.Position3 Then
                    End If

                    m_Graphics.DrawString(tt, myFont, textBrush, x + ux, y + uy)
                End If

                ' Inactive labels get an AlphaBlending.AlphaBlend overlay across the whole field
                ' rectangle, after the text has been drawn.
                If inactive = True Then
                    AlphaBlending.AlphaBlend(m_Graphics, ctl.Position1, ctl.Position2, ctl.Position3, ctl.Position4, 120, 0, 0, 0)
                End If

                ' Disposing here and setting the references to Nothing keeps the Finally block
                ' from disposing the same objects a second time.
                If Not myFont Is Nothing Then
                    myFont.Dispose()
                    myFont = Nothing
                End If
                If Not textBrush Is Nothing Then
                    textBrush.Dispose()
                    textBrush = Nothing
                End If
            Else

            End If

        Catch ex As Exception
            ' The exception text is stored in a local and discarded, so a failed label draw never
            ' reaches the caller.
            Dim s1 As String = ""
            s1 = ex.ToString
        Finally

            ' Finally also runs after every Exit Sub inside the Try. Any font or brush still held
            ' is released here.
            If Not foreBrush Is Nothing Then
                foreBrush.Dispose()
                foreBrush = Nothing
            End If
            If Not myFont Is Nothing Then
                myFont.Dispose()
                myFont = Nothing
            End If
            If Not textBrush Is Nothing Then
                textBrush.Dispose()
                textBrush = Nothing
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Builds a transparent, non-input CSchalter label with effects and 3D turned off. It does not
    ''' add the control to the form, so the caller must place it.
    ''' </summary>
    Public Function BezeichnungHinzufügenStatus(ByVal ctl As CControl) As CSchalter
        Dim Bezeichnung As New CSchalter
        Dim j As Integer
        Dim farbe As Integer

        If ctl.FieldFontEx Is Nothing Then
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Bezeichnung.FieldFontEx(ctl.FieldFontEx.Length)
                Bezeichnung.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        Bezeichnung.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        Bezeichnung.LayerNR = ctl.LayerNR
        Bezeichnung.Effects = 0
        Bezeichnung.Feldnummer = ctl.FeldNum
        Bezeichnung.Feldname = ctl.FeldNam.Trim
        Bezeichnung.FüNull = 0
        Bezeichnung.Passwort = 0
        Bezeichnung.Transparent = True
        Bezeichnung.TextWinkel = ctl.TextPara(3)
        Bezeichnung.Location = New Point(ctl.Position1, ctl.Position2)
        Bezeichnung.Size = New Size(ctl.Position3, ctl.Position4)
        Bezeichnung.Eingabefeld = False
        Bezeichnung.Ausrichtung = ctl.Nachkomma
        farbe = ctl.Farbwahl(0)
        Bezeichnung.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        Bezeichnung.Darstellung_3D = False
        Bezeichnung.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Bezeichnung.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        Bezeichnung.Textparameter(0) = ctl.TextPara(0)
        Bezeichnung.Textparameter(1) = ctl.TextPara(1)
        Bezeichnung.Textparameter(2) = ctl.TextPara(2)
        Bezeichnung.iFeldtexte(0) = ctl.TextVote(0)
        Bezeichnung.AlsSymbol = False

        ' letzter Wert iFeldtexte(7) ist für Prim_Lang ... d.h. 7
        For j = 0 To 7
            ' Text numbers greater than 0 from TextVote(0..7) are copied into iFeldtexte. Zero or
            ' negative entries keep the CSchalter's existing slot, except slot 0, which is
            ' assigned above in any case.
            farbe = ctl.TextVote(j)
            If farbe > 0 Then
                Bezeichnung.iFeldtexte(j) = farbe
            End If
        Next j
        Bezeichnung.Rounded = ctl.Rounded
        Bezeichnung.Sprache = Projekt.AktuelleSprache
        ' Pre-painting needs both VorzeichnenFlag and layer membership. Both operands are
        ' evaluated because And does not short-circuit.
        If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
            Bezeichnung.PaintParent(m_Hintergrundbild)
        End If
        Return Bezeichnung
    End Function

    ''' <summary>
    ''' Same setup as BezeichnungHinzufügenStatus, with two differences: the background behind the
    ''' field rectangle is captured with GetTransparentBackground, and the label is added to
    ''' Me.Controls.
    ''' </summary>
    Public Function BezeichnungHinzufügenNeu(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Bezeichnung As New CSchalter
        Dim j As Integer
        Dim farbe As Integer

        If ctl.FieldFontEx Is Nothing Then
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Bezeichnung.FieldFontEx(ctl.FieldFontEx.Length)
                Bezeichnung.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        Bezeichnung.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        Bezeichnung.LayerNR = ctl.LayerNR
        Bezeichnung.Effects = 0
        Bezeichnung.Feldnummer = ctl.FeldNum
        Bezeichnung.Feldname = ctl.FeldNam.Trim
        Bezeichnung.FüNull = 0
        Bezeichnung.Passwort = 0
        Bezeichnung.Transparent = True
        Bezeichnung.TextWinkel = ctl.TextPara(3)
        Bezeichnung.Location = New Point(ctl.Position1, ctl.Position2)
        Bezeichnung.Size = New Size(ctl.Position3, ctl.Position4)
        ' The background is captured before the control is added to the form, so the snapshot
        ' reflects what is behind the field at creation time.
        Bezeichnung.Hintergrundbild = GetTransparentBackground(New Rectangle(ctl.Position1, ctl.Position2, ctl.Position3, ctl.Position4))
        Bezeichnung.Eingabefeld = False
        Bezeichnung.Ausrichtung = ctl.Nachkomma
        farbe = ctl.Farbwahl(0)
        Bezeichnung.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        Bezeichnung.Darstellung_3D = False
        Bezeichnung.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Bezeichnung.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        Bezeichnung.Textparameter(0) = ctl.TextPara(0)
        Bezeichnung.Textparameter(1) = ctl.TextPara(1)
        Bezeichnung.Textparameter(2) = ctl.TextPara(2)
        Bezeichnung.iFeldtexte(0) = ctl.TextVote(0)
        Bezeichnung.AlsSymbol = False

        ' letzter Wert iFeldtexte(7) ist für Prim_Lang ... d.h. 7
        For j = 0 To 7
            ' Copies text numbers the same way as BezeichnungHinzufügenStatus: entries of 0 or
            ' less leave the slot unchanged.
            farbe = ctl.TextVote(j)
            If farbe > 0 Then
                Bezeichnung.iFeldtexte(j) = farbe
            End If
        Next j
        Bezeichnung.Rounded = ctl.Rounded

        Bezeichnung.Sprache = Projekt.AktuelleSprache
        If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
            Bezeichnung.PaintParent(m_Hintergrundbild)
        End If
        Me.Controls.Add(Bezeichnung)

        Return Bezeichnung
    End Function

    ''' <summary>
    ''' Builds a background-level label with every process address zeroed and factor 1. It uses the
    ''' whole m_Hintergrundbild as its background and adds itself to the form. InfoText and text
    ''' numbers other than slot 0 are not taken over.
    ''' </summary>
    Public Function BezeichnungHinzufügenAlt(ByVal ctl As CControl) As Control
        Dim BA As PVADR
        Dim Bezeichnung As New CSchalter
        Dim farbe As Integer

        If ctl.FieldFontEx Is Nothing Then
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Bezeichnung.FieldFontEx(ctl.FieldFontEx.Length)
                Bezeichnung.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        Bezeichnung.LayerNR = ctl.LayerNR
        Bezeichnung.Rounded = 0
        Bezeichnung.Effects = 0
        Bezeichnung.Feldnummer = ctl.FeldNum
        Bezeichnung.Feldname = ctl.FeldNam.Trim
        Bezeichnung.AlsSymbol = False
        Bezeichnung.FüNull = 0
        Bezeichnung.Passwort = 0
        Bezeichnung.Darstellung_3D = False
        Bezeichnung.InDenHindergrund = True
        Bezeichnung.Transparent = True
        Bezeichnung.Hintergrundbild = m_Hintergrundbild
        Bezeichnung.TextWinkel = ctl.TextPara(3)

        ' One zeroed PVADR serves as value, minimum, maximum and display address, so this label is
        ' bound to no process value.
        BA.GR = 0
        BA.PV = 0
        BA.Offset = 0
        BA.BitAnzahl = 0
        Bezeichnung.PVADResse = BA
        Bezeichnung.MinAdresse = BA
        Bezeichnung.MaxAdresse = BA
        Bezeichnung.PVAdresse_Darstellung = BA
        Bezeichnung.Faktor = 1

        Bezeichnung.Location = New Point(ctl.Position1, ctl.Position2)
        Bezeichnung.Size = New Size(ctl.Position3, ctl.Position4)

        Bezeichnung.Ausrichtung = ctl.Nachkomma
        farbe = ctl.Farbwahl(0)
        Bezeichnung.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        ' This overwrites the False set above: the 3D flag finally follows D3Darst.
        Bezeichnung.Darstellung_3D = ctl.D3Darst <> 0
        Bezeichnung.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Bezeichnung.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        Bezeichnung.Textparameter(0) = ctl.TextPara(0)
        Bezeichnung.Textparameter(1) = ctl.TextPara(1)
        Bezeichnung.Textparameter(2) = ctl.TextPara(2)
        Bezeichnung.iFeldtexte(0) = ctl.TextVote(0)
        Bezeichnung.Sprache = Projekt.AktuelleSprache
        ' The control is added right away; unlike the other builders, there is no pre-painting and
        ' no Protokollfeld option.
        Me.Controls.Add(Bezeichnung)

        Return Bezeichnung

    End Function


End Class
