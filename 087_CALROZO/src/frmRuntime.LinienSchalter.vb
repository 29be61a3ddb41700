' Builds the form's runtime controls from [Global].CControl configuration records: line diagrams,
' line animations, switches and key-transfer fields. The two line methods take a list, sort it
' with CLDComparer and merge runs of consecutive records that share one rectangle into a single
' control, appending one LDInfo or LAInfo entry per record. The switch and key-transfer methods
' each turn one record into one control. Each method unpacks the record's address quadruples into
' PVADR objects and maps its colours, and three of them resolve symbol images below
' m_ProjectFolder\VISSYMBO from numbers that encode folder and file. In report mode
' (Protokollfeld) controls are handed back instead of being placed on the form, except that line
' animations are always added to Controls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Collections
Imports System.Runtime.InteropServices
Imports Utility

Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Converts a list of line-diagram records into CLinienDiagramm controls. A new control starts
    ''' whenever a record's field number is more than one above the previous record's, or its
    ''' position or size differs; otherwise the record is appended to the current control as another
    ''' curve. The last control built is returned only when Protokollfeld is True, because in that
    ''' mode nothing is added to the form. Otherwise the result stays Nothing.
    ''' </summary>
    Public Function LinienDiagrammeHinzufügen(ByVal ctls As ArrayList, Optional ByVal Protokollfeld As Boolean = False) As Control
        ' Nachfolgend alle Controls verarbeitet, die Linien erzeugen:
        Dim ctl As [Global].CControl
        Dim Ctrl As CLinienDiagramm
        Dim Feldnum As Integer = 0, Lbreite As Integer
        Dim anfang As New Point(0, 0)
        Dim ende As New Size(0, 0)
        Dim diagInfo As LDInfo
        Dim MaxAdr As PVADR, MinAdr As PVADR, AnzMWAdr As PVADR
        Dim ProzessAdr As PVADR
        Dim status As PVADR
        ' The grouping below compares each record only with the one before it, so the order
        ' CLDComparer produces decides which records share a control.
        ctls.Sort(New CLDComparer)
        Dim i As Integer, index As Integer
        Dim symbolPfad As String
        Dim PfadOrig As String
        Dim ErrInfo As Integer
        For Each ctl In ctls
            ' Example: records with FeldNum 5 and 6 on the same rectangle share one control, while
            ' FeldNum 5 followed by 7, or any change in Position1–4, starts a new one. The
            ' comparison uses the raw Position2, before the status bar offset is added to the
            ' location.
            If ctl.FeldNum - Feldnum > 1 Or anfang.X <> ctl.Position1 _
                Or anfang.Y <> ctl.Position2 Or ende.Width <> ctl.Position3 _
                Or ende.Height <> ctl.Position4 Then
                Ctrl = New CLinienDiagramm
                ' In report mode the control is built and returned to the caller but not placed on
                ' the form.
                If Not Protokollfeld Then
                    If Not Ctrl Is Nothing Then
                        Controls.Add(Ctrl)
                    End If
                End If
                ' Combines two parameter bytes into one number with TextPara(5) as the high part:
                ' 1 and 44 give 1*256+44 = 300.
                Ctrl.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
                Ctrl.LayerNR = ctl.LayerNR
                Ctrl.Effects = ctl.Effect
                Ctrl.Feldnummer = ctl.FeldNum
                Ctrl.Feldname = ctl.FeldNam.Trim
                ' Only the displayed location is shifted down by m_statusLeisteOffset; the
                ' grouping state keeps the unshifted coordinates.
                Ctrl.Location = New Point(ctl.Position1, ctl.Position2 + Me.m_statusLeisteOffset)
                Ctrl.Size = New Size(ctl.Position3, ctl.Position4)
                Ctrl.Darstellung_3D = (ctl.D3Darst <> 0)
                Ctrl.Rounded = ctl.Rounded
                Ctrl.ArrayItem = ctl.BildOffset_Array
                ' Bit 7 (value 128) of TextPara(0) selects a background symbol instead of a plain
                ' background colour.
                If ctl.TextPara(0) And 128 Then
                    Ctrl.HGAlsSymbol = True
                    ' TextVote(0) packs folder and file as folder*100+file: 1203 gives folder 12
                    ' and file 03, which resolves to VISSYMBO\12\03.png below the project folder.
                    index = ctl.TextVote(0) Mod 100
                    i = ctl.TextVote(0) \ 100
                    symbolPfad = ""
                    symbolPfad = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & i.ToString("D2") & IO.Path.DirectorySeparatorChar & index.ToString("D2") & ".png"
                    If File.Exists(symbolPfad) Then
                        Try
                            ' Width and height are read from the .png. ErrInfo records the step
                            ' reached (2 for width, 3 for height) so the message box shows where
                            ' reading stopped. If the bitmap cannot be opened at all, ErrInfo
                            ' still holds its value from an earlier record, or 0 on the first one.
                            Using bm As New Bitmap(symbolPfad)
                                ErrInfo = 2
                                Ctrl.SymbolBreite = bm.Width
                                ErrInfo = 3
                                Ctrl.SymbolHöhe = bm.Height
                            End Using
                        Catch ex As Exception
                            MsgBox(ErrInfo.ToString & vbCrLf & ex.ToString)
                        End Try
                    End If
                    ' If a .bmp with the same folder and number exists, it becomes the symbol file
                    ' instead of the .png, although the dimensions above still come from the .png.
                    PfadOrig = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & i.ToString("D2") & IO.Path.DirectorySeparatorChar & index.ToString("D2") & ".bmp"
                    If Not File.Exists(PfadOrig) Then
                        'Symbol existiert nicht
                    Else
                        'Symbol gefunden im alten Format
                        symbolPfad = PfadOrig
                    End If
                    ' Symboldatei is left unset when neither file exists.
                    If File.Exists(symbolPfad) Then
                        Ctrl.Symboldatei = symbolPfad
                    Else
                    End If
                Else
                    Ctrl.HGAlsSymbol = False
                    ' The background colour comes from Farbwahl(0), while each curve's colour
                    ' below comes from Farbwahl(1).
                    Lbreite = ctl.Farbwahl(0)
                    Ctrl.Hintergrundfarbe = Lbreite
                End If
                ' Bit 6 (value 64) of TextPara(0) marks the field as transparent.
                If ctl.TextPara(0) And 64 Then
                    'Rahmentyp x
                    Ctrl.Transparent = ctl.TextPara(0) And 64
                End If
            End If

            ' Updated for every record, not only when a control is created, so each record is
            ' compared with its immediate predecessor.
            Feldnum = ctl.FeldNum
            anfang = New Point(ctl.Position1, ctl.Position2)
            ende = New Size(ctl.Position3, ctl.Position4)
            ' Assigned again for each record of a group, so the control keeps the last record's
            ' TextPara(1).
            Ctrl.DatenTypAnzeige = ctl.TextPara(1)

            'Nunmehr den Linientyp in Ctrl.Linientypen einfügen:
            diagInfo = New LDInfo
            diagInfo.FeldNR = ctl.FeldNum

            ' Each record contributes one LDInfo, whose process value address is built from
            ' Adresse1–4 plus the array offset.
            ProzessAdr = New PVADR
            ProzessAdr.GR = ctl.Adresse1
            ProzessAdr.PV = ctl.Adresse2
            ProzessAdr.Offset = ctl.Adresse3
            ProzessAdr.BitAnzahl = ctl.Adresse4
            ProzessAdr.ArrayIndex = ctl.BildOffset_Array
            'Adresse mit dranhängen, wenn Eingabe möglich ist:
            MinAdr = New PVADR
            MaxAdr = New PVADR
            AnzMWAdr = New PVADR
            MinAdr.GR = ctl.MinAdr1
            MinAdr.PV = ctl.MinAdr2
            MinAdr.Offset = ctl.MinAdr3
            MinAdr.BitAnzahl = ctl.MinAdr4
            MinAdr.ArrayIndex = ctl.MinArrayIndex
            MaxAdr.GR = ctl.MaxAdr1
            MaxAdr.PV = ctl.MaxAdr2
            MaxAdr.Offset = ctl.MaxAdr3
            MaxAdr.BitAnzahl = ctl.MaxAdr4
            MaxAdr.ArrayIndex = ctl.MaxArrayIndex

            AnzMWAdr.GR = ctl.MinGrenz1
            AnzMWAdr.PV = ctl.MinGrenz2
            AnzMWAdr.Offset = ctl.MinGrenz3
            AnzMWAdr.BitAnzahl = ctl.MinGrenz4
            AnzMWAdr.ArrayIndex = ctl.MinGWArrayIndex

            diagInfo.PVAdresse = ProzessAdr
            diagInfo.MinAdresse = MinAdr
            diagInfo.MaxAdresse = MaxAdr
            diagInfo.PVAnzMW = AnzMWAdr
            ' The scale factor is parsed from the record's Formel text.
            diagInfo.Faktor = [Global].ConvertString2Double(ctl.Formel.Trim)
            diagInfo.Offset = ctl.Offset
            ' The line width is stored in the record's Passwort field.
            diagInfo.Linienbreite = ctl.Passwort
            ' Only normal-width lines keep the dash style from Nachkomma; any other width is
            ' forced to a solid line.
            If diagInfo.Linienbreite = Linienbreite.NORMAL Then
                diagInfo.Linientyp = ctl.Nachkomma
            Else
                diagInfo.Linientyp = Linientyp.DURCHGEHEND
            End If

            Lbreite = ctl.Farbwahl(1)

            diagInfo.VGFarbe = Lbreite
            diagInfo.LayerNR = ctl.LayerNR
            diagInfo.DatenTypAnzeige = ctl.TextPara(1)
            diagInfo.Orientierung = ctl.TextPara(2)

            ' The status address is built the same way from Status1–4 and its own array index.
            status = New PVADR
            status.GR = ctl.Status1
            status.PV = ctl.Status2
            status.Offset = ctl.Status3
            status.BitAnzahl = ctl.Status4
            status.ArrayIndex = ctl.StatusArrayIndex
            diagInfo.StatusAdresse = status
            ' Appended to the current control, which is either newly created or the one made for
            ' an earlier record of the same group.
            Ctrl.Diagramme.Add(diagInfo)

        Next
        ' The result is assigned only in report mode.
        If Protokollfeld Then LinienDiagrammeHinzufügen = Ctrl

    End Function
    ''' <summary>
    ''' Builds CLinienAnimation controls with the same grouping rule as the diagram method, adding
    ''' one LAInfo per record. Unlike the diagram method, it adds every new control to the form
    ''' whether or not Protokollfeld is set, and it returns nothing.
    ''' </summary>
    Private Sub LinienAnimationenHinzufügen(ByVal ctls As ArrayList, Optional ByVal Protokollfeld As Boolean = False)
        ' Nachfolgend alle Controls verarbeitet, die Linien erzeugen:
        Dim ctl As [Global].CControl
        Dim Ctrl As CLinienAnimation
        Dim Feldnum As Integer = 0
        Dim anfang As New Point(0, 0)
        Dim ende As New Size(0, 0)
        Dim hintergrund As Integer
        Dim animInfo As LAInfo
        Dim ProzessAdr As PVADR
        ctls.Sort(New CLDComparer)

        For Each ctl In ctls

            If ctl.FeldNum - Feldnum > 1 Or anfang.X <> ctl.Position1 _
                Or anfang.Y <> ctl.Position2 Or ende.Width <> ctl.Position3 _
                Or ende.Height <> ctl.Position4 Then
                Ctrl = New CLinienAnimation
                Ctrl.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)

                If Not Ctrl Is Nothing Then
                    Controls.Add(Ctrl)
                End If
                Ctrl.LayerNR = ctl.LayerNR
                Ctrl.Effects = ctl.Effect

                Ctrl.Feldnummer = ctl.FeldNum
                Ctrl.Feldname = ctl.FeldNam.Trim
                Ctrl.Location = New Point(ctl.Position1, ctl.Position2 + Me.m_statusLeisteOffset)
                Ctrl.Size = New Size(ctl.Position3, ctl.Position4)
                ' The scale factors relate the control's pixel size to 255: a width of 510 gives
                ' Skalierung_X = 2.0.
                Ctrl.Skalierung_X = Ctrl.Width / 255.0#
                Ctrl.Skalierung_Y = Ctrl.Height / 255.0#
                Ctrl.Darstellung_3D = (ctl.D3Darst <> 0)
                Ctrl.Rounded = ctl.Rounded

                ' Farbwahl(0) is the control's background, and Farbwahl(1) below is each record's
                ' line colour.
                hintergrund = ctl.Farbwahl(0)
                Ctrl.Hintergrundfarbe = hintergrund
            End If

            Feldnum = ctl.FeldNum
            anfang = New Point(ctl.Position1, ctl.Position2)
            ende = New Size(ctl.Position3, ctl.Position4)

            'Nunmehr den Linientyp in Ctrl.Linientypen einfügen:
            animInfo = New LAInfo

            ProzessAdr = New PVADR
            ProzessAdr.GR = ctl.Adresse1
            ProzessAdr.PV = ctl.Adresse2
            ProzessAdr.Offset = ctl.Adresse3
            ProzessAdr.BitAnzahl = ctl.Adresse4
            ProzessAdr.ArrayIndex = ctl.BildOffset_Array
            animInfo.PVAdresse = ProzessAdr

            ' The value buffers hold one element per 16 bits of the address: BitAnzahl 64 gives
            ' Werte(0 To 3). CInt rounds half to even, so 24 bits (1.5) give 2 elements and 8 bits
            ' (0.5) give 0, an empty array.
            ReDim animInfo.Werte(0 To CInt(ProzessAdr.BitAnzahl / 16) - 1)
            ' Werte_Kopie is sized exactly like Werte.
            ReDim animInfo.Werte_Kopie(0 To CInt(ProzessAdr.BitAnzahl / 16) - 1)

            ' As for the diagrams, the line width comes from the Passwort field.
            animInfo.Linienbreite = ctl.Passwort
            hintergrund = ctl.Farbwahl(1)
            animInfo.Linienfarbe = hintergrund
            Ctrl.Diagramme.Add(animInfo)

        Next

    End Sub

    ''' <summary>
    ''' Builds one CSchalter from a single record. The control is always returned. Only outside
    ''' report mode is it refreshed, optionally pre-painted onto the background, added to the form
    ''' and wired to Schalter_Click.
    ''' </summary>
    Public Function SchalterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Ctrl As New CSchalter
        Dim ordnerNr As Integer
        ' FieldFontEx is taken over only when the record carries a non-empty array.
        If ctl.FieldFontEx Is Nothing Then
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Ctrl.FieldFontEx(0 To ctl.FieldFontEx.Length)
                Ctrl.FieldFontEx = ctl.FieldFontEx
            End If
        End If

        Ctrl.Feldtyp = ctl.Feldtyp
        Ctrl.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        Ctrl.LayerNR = ctl.LayerNR
        Ctrl.Effects = ctl.Effect
        Ctrl.Feldnummer = ctl.FeldNum
        Ctrl.Feldname = ctl.FeldNam.Trim
        Ctrl.FüNull = ctl.FüNull
        Ctrl.Passwort = ctl.Passwort
        ' Here TextPara(3) is the text angle, while TextPara(0)–(2) are copied into Textparameter
        ' further down.
        Ctrl.TextWinkel = ctl.TextPara(3)

        Dim ProzessAdr As PVADR
        ProzessAdr = New PVADR
        ProzessAdr.GR = ctl.Adresse1
        ProzessAdr.PV = ctl.Adresse2
        ProzessAdr.Offset = ctl.Adresse3
        ProzessAdr.BitAnzahl = ctl.Adresse4
        ProzessAdr.ArrayIndex = ctl.BildOffset_Array

        'Adresse mit dranhängen, wenn Eingabe möglich ist:
        Dim MaxAdr As PVADR, MinAdr As PVADR, AnzMWAdr As PVADR
        MinAdr = New PVADR
        MaxAdr = New PVADR
        AnzMWAdr = New PVADR
        MinAdr.GR = ctl.MinAdr1
        MinAdr.PV = ctl.MinAdr2
        MinAdr.Offset = ctl.MinAdr3
        MinAdr.BitAnzahl = ctl.MinAdr4
        MinAdr.ArrayIndex = ctl.MinArrayIndex
        MaxAdr.GR = ctl.MaxAdr1
        MaxAdr.PV = ctl.MaxAdr2
        MaxAdr.Offset = ctl.MaxAdr3
        MaxAdr.BitAnzahl = ctl.MaxAdr4
        MaxAdr.ArrayIndex = ctl.MaxArrayIndex

        AnzMWAdr.GR = ctl.MinGrenz1
        AnzMWAdr.PV = ctl.MinGrenz2
        AnzMWAdr.Offset = ctl.MinGrenz3
        AnzMWAdr.BitAnzahl = ctl.MinGrenz4
        AnzMWAdr.ArrayIndex = ctl.MinGWArrayIndex
        Ctrl.PVADResse = ProzessAdr
        Ctrl.MinAdresse = MinAdr
        Ctrl.MaxAdresse = MaxAdr
        Ctrl.PVAdresse_Darstellung = AnzMWAdr

        ' Unlike the line controls, no status bar offset is added to the location.
        Ctrl.Location = New Point(ctl.Position1, ctl.Position2)
        Ctrl.Size = New Size(ctl.Position3, ctl.Position4)

        If ctl.TextPara(0) And 64 Then
            'Rahmentyp x
            Ctrl.Transparent = ctl.TextPara(0) And 64
            ' hasTransparentControls is a form-wide flag, set as soon as any transparent switch or
            ' key-transfer field is built.
            hasTransparentControls = True
        End If

        ' A missing factor, or one that parses to 0, falls back to 1, so Faktor is never zero.
        If ctl.Formel.Length > 0 Then
            Ctrl.Faktor = New System.Decimal([Global].ConvertString2Double(ctl.Formel.Trim))
            If Ctrl.Faktor = 0D Then Ctrl.Faktor = 1D
        Else
            Ctrl.Faktor = 1D
        End If
        Ctrl.Offset = ctl.Offset
        Ctrl.Eingabefeld = (ctl.EinFeld <> 0)
        Ctrl.Ausrichtung = ctl.Nachkomma

        Dim farbe As Int32
        ' Farbwahl(0)–(7) become the eight background colours and Farbwahl(8)–(15) the eight
        ' foreground colours. Each value is split with Red, Green and Blue and rebuilt with the
        ' three-argument Color.FromArgb, which yields a fully opaque colour.
        farbe = ctl.Farbwahl(0)

        Ctrl.Hintergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(1)

        Ctrl.Hintergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(2)

        Ctrl.Hintergrundfarben(2) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(3)

        Ctrl.Hintergrundfarben(3) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(4)

        Ctrl.Hintergrundfarben(4) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(5)
        Ctrl.Hintergrundfarben(5) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(6)
        Ctrl.Hintergrundfarben(6) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(7)
        Ctrl.Hintergrundfarben(7) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(8)
        Ctrl.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(9)
        Ctrl.Vordergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(10)
        Ctrl.Vordergrundfarben(2) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(11)
        Ctrl.Vordergrundfarben(3) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(12)
        Ctrl.Vordergrundfarben(4) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(13)
        Ctrl.Vordergrundfarben(5) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(14)
        Ctrl.Vordergrundfarben(6) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(15)
        Ctrl.Vordergrundfarben(7) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))

        Ctrl.Darstellung_3D = (ctl.D3Darst <> 0)
        ' Three fonts and three text heights, matched by index.
        Ctrl.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Ctrl.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}


        Ctrl.Textparameter(0) = ctl.TextPara(0)
        Ctrl.Textparameter(1) = ctl.TextPara(1)
        Ctrl.Textparameter(2) = ctl.TextPara(2)

        ' Winkel values 1–3 add a rotation suffix to symbol file names; any other value uses the
        ' unrotated file.
        Dim Drehung As String = ""
        Select Case ctl.Winkel
            Case 1
                Drehung = "_90"
            Case 2
                Drehung = "_180"
            Case 3
                Drehung = "_270"
        End Select

        ' Bit 7 of TextPara(0) switches to symbol display; otherwise numbered field texts are
        ' used.
        If Ctrl.Textparameter(0) And 128 Then
            Ctrl.AlsSymbol = True
            Dim index As Integer
            Dim i As Integer
            ' Number of symbols to load: 8 by default, or 2^BitAnzahl when fewer than 3 bits are
            ' set. The display address is used when it has bits, otherwise the process address.
            ' Examples: 1 bit gives 2, 2 bits give 4, 0 bits give 1, and 5 bits stay at 8.
            Dim AnzahlPositionen As Integer = 8
            Dim PfadFürSymbol As String
            If AnzMWAdr.BitAnzahl > 0 Then
                If Ctrl.PVAdresse_Darstellung.BitAnzahl < 3 Then
                    AnzahlPositionen = 2 ^ Ctrl.PVAdresse_Darstellung.BitAnzahl
                End If
            Else
                If Ctrl.PVADResse.BitAnzahl < 3 Then
                    AnzahlPositionen = 2 ^ Ctrl.PVADResse.BitAnzahl
                End If
            End If
            For index = 0 To AnzahlPositionen - 1
                ' TextVote splits into folder*100+file as in the diagrams: 512 with Winkel 1
                ' resolves to VISSYMBO\05\12_90.png. A value of -1 leaves that position without a
                ' symbol.
                i = ctl.TextVote(index) Mod 100
                ordnerNr = ctl.TextVote(index) \ 100
                If ctl.TextVote(index) = -1 Then
                Else
                    PfadFürSymbol = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & ordnerNr.ToString("D2") & IO.Path.DirectorySeparatorChar & i.ToString("D2") & Drehung & ".png"
                    Ctrl.Symbole(index) = [Global].GetSymbolFromCache(PfadFürSymbol)
                End If
            Next
        Else
            Ctrl.AlsSymbol = False
            Dim i As Integer
            Dim iXYZ As Integer
            ' In text mode all eight TextVote entries are text numbers; zero or negative entries
            ' leave iFeldtexte unchanged.
            For iXYZ = 0 To 7
                i = ctl.TextVote(iXYZ)
                If i > 0 Then
                    Ctrl.iFeldtexte(iXYZ) = i
                End If
            Next

        End If
        Ctrl.Rounded = ctl.Rounded
        Ctrl.Sprache = Projekt.AktuelleSprache

        Ctrl.ArrayItem = ctl.BildOffset_Array

        Ctrl.FieldgroupableBlocked = (ctl.FieldGroupableBlocked <> 0)
        If Not Protokollfeld Then
            Ctrl.Aktualisieren()
            ' Pre-painting onto m_Hintergrundbild happens only when VorzeichnenFlag is set and the
            ' field's layer passes IsInLayer.
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                Ctrl.PaintParent(Me.m_Hintergrundbild)
            End If

            Controls.Add(Ctrl)

            AddHandler Ctrl.Click, AddressOf Schalter_Click

        End If
        SchalterHinzufügen = Ctrl

    End Function

    ''' <summary>
    ''' Builds one cTastenTransfer from a record, mostly like a switch but with a narrower
    ''' configuration. The address is capped at 2 bits, only two background colours, two foreground
    ''' colours and two field texts are used, and clicks go to Tastentransfer_Click.
    ''' </summary>
    Private Function TastentransferHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Ctrl As New cTastenTransfer

        Ctrl.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        If ctl.FieldFontEx Is Nothing Then
        Else
            If ctl.FieldFontEx.Length > 0 Then
                ReDim Ctrl.FieldFontEx(0 To ctl.FieldFontEx.Length)
                Ctrl.FieldFontEx = ctl.FieldFontEx
            End If
        End If
        Ctrl.LayerNR = ctl.LayerNR
        Ctrl.Effects = ctl.Effect
        Ctrl.Feldnummer = ctl.FeldNum
        Ctrl.Feldname = ctl.FeldNam.Trim
        Ctrl.FüNull = ctl.FüNull
        Ctrl.Passwort = ctl.Passwort
        ' The text angle from TextPara(3) is applied only when the field is not in symbol mode.
        If ctl.TextPara(0) And 128 Then
        Else
            Ctrl.TextWinkel = ctl.TextPara(3)
        End If
        ' Aufruf supplies the application name, and Formel supplies the key codes as text rather
        ' than a factor.
        Ctrl.NameDerAnwendung = ctl.Aufruf
        Ctrl.TastenCodes = ctl.Formel

        Dim ProzessAdr As PVADR
        ProzessAdr = New PVADR
        ProzessAdr.GR = ctl.Adresse1
        ProzessAdr.PV = ctl.Adresse2
        ProzessAdr.Offset = ctl.Adresse3
        ProzessAdr.BitAnzahl = ctl.Adresse4
        ' Capping at 2 bits limits the symbol count below to at most 4: Adresse4 = 8 becomes
        ' BitAnzahl 2, giving 2^2 = 4 symbols.
        If ProzessAdr.BitAnzahl > 2 Then ProzessAdr.BitAnzahl = 2
        ProzessAdr.ArrayIndex = ctl.BildOffset_Array
        Ctrl.PVADResse = ProzessAdr

        Ctrl.Location = New Point(ctl.Position1, ctl.Position2)
        Ctrl.Size = New Size(ctl.Position3, ctl.Position4)

        If ctl.TextPara(0) And 64 Then

            Ctrl.Transparent = True
            hasTransparentControls = True
        End If

        ' The control is always an input field, whatever the record's EinFeld value.
        Ctrl.Eingabefeld = True

        ' Nachkomma serves as the visibility switch: 0 hides the control, any other value shows
        ' it, and Sichtbar mirrors Visible.
        If ctl.Nachkomma = 0 Then
            Ctrl.Visible = False
            Ctrl.Sichtbar = False
        Else
            Ctrl.Visible = True
            Ctrl.Sichtbar = True
        End If

        Dim farbe As Int32
        ' Farbwahl(0)–(1) are the background colours and Farbwahl(2)–(3) the foreground colours.
        farbe = ctl.Farbwahl(0)
        Ctrl.Hintergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(1)
        Ctrl.Hintergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(2)
        Ctrl.Vordergrundfarben(0) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(3)
        Ctrl.Vordergrundfarben(1) = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))

        Ctrl.Darstellung_3D = (ctl.D3Darst <> 0)
        Ctrl.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        Ctrl.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}


        Ctrl.Textparameter(0) = ctl.TextPara(0)
        Ctrl.Textparameter(1) = ctl.TextPara(1)
        Ctrl.Textparameter(2) = ctl.TextPara(2)

        Dim Drehung As String = ""
        Select Case ctl.Winkel
            Case 1
                Drehung = "_90"
            Case 2
                Drehung = "_180"
            Case 3
                Drehung = "_270"
        End Select


        Dim Index As Integer
        If Ctrl.Textparameter(0) And 128 Then
            Ctrl.AlsSymbol = True
            Dim AnzSymb As Integer = 8
            ' Fewer than 3 bits give 2^BitAnzahl symbols; since the cap above keeps BitAnzahl at 2
            ' or less for the usual non-negative values, this is 1, 2 or 4.
            If Ctrl.PVADResse.BitAnzahl < 3 Then
                AnzSymb = 2 ^ Ctrl.PVADResse.BitAnzahl
            End If
            Dim i As Integer
            Dim index2 As Integer
            Dim pfad As String
            For Index = 0 To AnzSymb - 1
                ' Same folder*100+file split as for switches; -1 skips that position.
                index2 = ctl.TextVote(Index) Mod 100
                i = ctl.TextVote(Index) \ 100
                If ctl.TextVote(Index) = -1 Then
                Else
                    pfad = ""
                    pfad = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & i.ToString("D2") & IO.Path.DirectorySeparatorChar & index2.ToString("D2") & Drehung & ".png"
                    Ctrl.Symbole(Index) = [Global].GetSymbolFromCache(pfad)
                End If
            Next
        Else
            Ctrl.AlsSymbol = False
            Dim Txt As Integer
            ' Only TextVote(0) and TextVote(1) are used as field texts, and non-positive values
            ' are ignored.
            Txt = ctl.TextVote(0)
            If Txt > 0 Then
                Ctrl.iFeldtexte(0) = Txt
            End If
            Txt = ctl.TextVote(1)
            If Txt > 0 Then
                Ctrl.iFeldtexte(1) = Txt
            End If
        End If

        Ctrl.Sprache = Projekt.AktuelleSprache
        Ctrl.Rounded = ctl.Rounded
        ' Outside report mode the control is refreshed, added and wired to its click handler,
        ' without the pre-painting step the switch uses.
        If Not Protokollfeld Then
            Ctrl.Aktualisieren()
            Controls.Add(Ctrl)
            AddHandler Ctrl.Click, AddressOf Tastentransfer_Click
        End If
        TastentransferHinzufügen = Ctrl
    End Function
End Class
