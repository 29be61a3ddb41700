' Builds runtime display controls from a stored control description (CControl): a bit switch, a
' database report/diagram and a scale. Each builder copies position, size, layer, fonts, colours
' and the process-variable addresses into a new control, and decodes the packed parameter fields
' along the way. Unless Protokollfeld is True, the control is added to the form's Controls
' collection; the control is returned in both cases. The builders share form state:
' hasTransparentControls is raised for transparent controls, and symbol image paths are built from
' m_ProjectFolder and loaded through Global.GetSymbolFromCache.
Imports System
Imports System.IO.Ports
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Text
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates a cBitschalter from ctl and returns it. Bit 7 (&amp;H80) of TextPara(0) decides
    ''' whether its states are shown as symbols or as field texts.
    ''' </summary>
    Public Function BitSchalterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Farbe As Integer
        Dim FeldNum As Integer
        Dim FeldVar As Integer

        Dim Standarsymbol As String

        ' BitSchalter
        Dim DummySchalter As New cBitschalter

        ' Joins two bytes into one info text number, with TextPara(5) as the high byte and
        ' TextPara(4) as the low byte; e.g. 2 and 10 give 2*256+10 = 522.
        DummySchalter.InfoText = CInt(ctl.TextPara(5)) * 256 + CInt(ctl.TextPara(4))

        ' FieldFontEx is assigned only when ctl has a non-empty array; when it is Nothing or
        ' empty, the switch's own value is left untouched.
        If ctl.FieldFontEx Is Nothing Then
            '--------------------
        ElseIf ctl.FieldFontEx.Length > 0 Then
            DummySchalter.FieldFontEx = New StructFieldFontEx(ctl.FieldFontEx.Length) {}
            DummySchalter.FieldFontEx = ctl.FieldFontEx
        End If
        DummySchalter.LayerNR = ctl.LayerNR 'Integer
        DummySchalter.Effects = ctl.Effect 'Integer
        DummySchalter.Feldnummer = ctl.FeldNum 'Integer
        DummySchalter.Feldname = ctl.FeldNam.Trim 'String
        DummySchalter.FüNull = ctl.FüNull 'Integer
        DummySchalter.Passwort = ctl.Passwort

        ' In symbol mode (bit 7 set) TextPara(3) is not used as the text angle; the angle only
        ' matters when text is drawn.
        If CBool(ctl.TextPara(0) And &H80) Then
            '
        Else
            DummySchalter.TextWinkel = ctl.TextPara(3)
        End If

        'Transparente Controls haben nun in der Para 0, das Bit 6 gesetzt
        If CBool(ctl.TextPara(0) And &H40) Then
            DummySchalter.Transparent = True
            Me.hasTransparentControls = True
        End If

        ' The main process-variable address is made from the four address parts plus the array
        ' index taken from BildOffset_Array.
        Dim Adresse = New PVADR 'ADResse des OP
        Adresse.GR = ctl.Adresse1
        Adresse.PV = ctl.Adresse2
        Adresse.Offset = ctl.Adresse3
        Adresse.BitAnzahl = ctl.Adresse4
        Adresse.ArrayIndex = ctl.BildOffset_Array

        ' Adressen
        Dim MaxAdresse As PVADR
        Dim MinAdresse As PVADR
        MinAdresse = New PVADR
        MaxAdresse = New PVADR

        MinAdresse.GR = ctl.MinAdr1
        MinAdresse.PV = ctl.MinAdr2
        MinAdresse.Offset = ctl.MinAdr3
        MinAdresse.BitAnzahl = ctl.MinAdr4
        MinAdresse.ArrayIndex = ctl.MinArrayIndex

        ' max
        MaxAdresse.GR = ctl.MaxAdr1
        MaxAdresse.PV = ctl.MaxAdr2
        MaxAdresse.Offset = ctl.MaxAdr3
        MaxAdresse.BitAnzahl = ctl.MaxAdr4
        MaxAdresse.ArrayIndex = ctl.MaxArrayIndex

        DummySchalter.PVADResse = Adresse
        DummySchalter.MinAdresse = MinAdresse
        DummySchalter.MaxAdresse = MaxAdresse


        DummySchalter.Location = New Point(ctl.Position1, ctl.Position2)

        DummySchalter.Size = New Size(ctl.Position3, ctl.Position4)

        ' The factor is parsed from the Formel text; a result of 0 is replaced by 1, so the switch
        ' never stores a zero factor.
        DummySchalter.Faktor = [Global].ConvertString2Double(ctl.Formel.Trim())
        If DummySchalter.Faktor = 0 Then
            DummySchalter.Faktor = 1
        End If

        DummySchalter.Offset = ctl.Offset
        ' The stored integer fields become flags: any non-zero value means True.
        DummySchalter.Eingabefeld = ctl.EinFeld <> 0
        ' Ausrichtung is read from the Nachkomma field of the description.
        DummySchalter.Ausrichtung = ctl.Nachkomma

        ' Hintergrundfarben festlegen
        '---------------------------------------------------------
        Farbe = ctl.Farbwahl(0)
        DummySchalter.Hintergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(1)
        DummySchalter.Hintergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(2)
        DummySchalter.Hintergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(3)
        DummySchalter.Hintergrundfarben(3) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(4)
        DummySchalter.Hintergrundfarben(4) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(5)
        DummySchalter.Hintergrundfarben(5) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(6)
        DummySchalter.Hintergrundfarben(6) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(7)
        DummySchalter.Hintergrundfarben(7) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

        'Vordergrundfarben festlegen
        '---------------------------------------------------------
        Farbe = ctl.Farbwahl(8)
        DummySchalter.Vordergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(9)
        DummySchalter.Vordergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(10)
        DummySchalter.Vordergrundfarben(2) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(11)
        DummySchalter.Vordergrundfarben(3) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(12)
        DummySchalter.Vordergrundfarben(4) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(13)
        DummySchalter.Vordergrundfarben(5) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(14)
        DummySchalter.Vordergrundfarben(6) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(15)
        DummySchalter.Vordergrundfarben(7) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

        DummySchalter.Darstellung_3D = ctl.D3Darst <> 0

        'Schriftart festlegen
        DummySchalter.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}

        'Schriftgröße festlegen
        DummySchalter.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        DummySchalter.Textparameter(0) = ctl.TextPara(0)
        DummySchalter.Textparameter(1) = ctl.TextPara(1)
        DummySchalter.Textparameter(2) = ctl.TextPara(2)

        ' The rotation in Winkel picks a file name suffix for the symbols: 1 gives "_90", 2 gives
        ' "_180", 3 gives "_270", and any other value, 0 included, gives no suffix.
        Standarsymbol = ""
        Select Case ctl.Winkel
            Case 1
                Standarsymbol = "_90"
            Case 2
                Standarsymbol = "_180"
            Case 3
                Standarsymbol = "_270"
        End Select

        ' In symbol mode there is one symbol per possible value of the addressed bits, up to 8.
        ' BitAnzahl 0, 1 and 2 give 1, 2 and 4 symbols; 3 or more gives 8.
        If CBool(DummySchalter.Textparameter(0) And &H80) Then
            DummySchalter.AlsSymbol = True
            Dim Anzsymbole As Integer = 8
            If DummySchalter.PVADResse.BitAnzahl < 3 Then
                Anzsymbole = CInt(2 ^ DummySchalter.PVADResse.BitAnzahl)
            End If
            For pos As Integer = 0 To Anzsymbole - 1
                ' A TextVote entry of -1 means no symbol for that state. Any other entry encodes
                ' folder*100+file; e.g. 1203 with Winkel 1 loads "VISSYMBO/12/03_90.png".
                ' m_ProjectFolder is concatenated directly here, so it has to end with a
                ' separator.
                If ctl.TextVote(pos) <> -1 Then

                    FeldNum = ctl.TextVote(pos) Mod 100
                    FeldVar = ctl.TextVote(pos) \ 100

                    Dim s As String = ""
                    s = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & FeldVar.ToString("D2") & IO.Path.DirectorySeparatorChar & FeldNum.ToString("D2") & Standarsymbol & ".png"
                    DummySchalter.Symbole(pos) = [Global].GetSymbolFromCache(s)

                End If
            Next

        Else
            DummySchalter.AlsSymbol = False

            ' Feldtext eintragen
            '---------------------------------------------------------
            Dim nr As Integer
            ' Text mode always reads TextVote(0..7), eight entries. Only positive numbers are
            ' stored in iFeldtexte; 0 and negative entries leave that slot unchanged.
            Dim index As Integer = 0
            Do
                nr = ctl.TextVote(index)
                If nr > 0 Then
                    DummySchalter.iFeldtexte(index) = nr
                End If
                index = index + 1
            Loop While index <= 7
        End If

        DummySchalter.Sprache = Projekt.AktuelleSprache
        DummySchalter.Rounded = ctl.Rounded
        DummySchalter.ArrayItem = ctl.BildOffset_Array

        'v5.1.0.5
        DummySchalter.FieldgroupableBlocked = ctl.FieldGroupableBlocked <> 0

        'Nur Anzeigen wenn es kein Protokollfeld ist
        If Not Protokollfeld Then
            ' And is not short-circuiting, so IsInLayer is called even when VorzeichnenFlag is
            ' False. The parent background is painted into the switch before the first
            ' Aktualisieren, and only then is the switch added to the form.
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then DummySchalter.PaintParent(m_Hintergrundbild)
            DummySchalter.Aktualisieren()
            Me.Controls.Add(DummySchalter)

            ' Only displayed switches get the click handler; protocol-only switches are returned
            ' without one.
            AddHandler DummySchalter.Click, New System.EventHandler(AddressOf Me.BitSchalter_Click)
        End If

        Return DummySchalter

    End Function

    ''' <summary>
    ''' Creates a DBReportPro (table, bar or line diagram) from ctl. TextVote(6) packs two values:
    ''' part 0 is the mode passed to the constructor and stored in Mode, and part 1 is the view.
    ''' </summary>
    Public Function DBReportProHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As DBReportPro
        Dim Winkel As Integer = I2B(ctl.TextVote(6), 0) '0=Tabelle 1=Balken 2=Linie
        Dim Anzeige As DBReportPro = New DBReportPro(CByte(Winkel))
        Dim Adresse As PVADR = New PVADR

        Adresse.GR = ctl.Adresse1
        Adresse.PV = ctl.Adresse2
        Adresse.Offset = ctl.Adresse3
        Adresse.BitAnzahl = ctl.Adresse4

        Dim MaxAdr As PVADR = New PVADR
        Dim MinAdr As PVADR = New PVADR
        Dim MaxGrenze As PVADR = New PVADR
        Dim MinGrenze As PVADR = New PVADR
        Adresse.ArrayIndex = ctl.BildOffset_Array

        'minwert
        MinAdr.GR = ctl.MinAdr1
        MinAdr.PV = ctl.MinAdr2
        MinAdr.Offset = ctl.MinAdr3
        MinAdr.BitAnzahl = ctl.MinAdr4
        MinAdr.ArrayIndex = ctl.MinArrayIndex

        'maxwert
        MaxAdr.GR = ctl.MaxAdr1
        MaxAdr.PV = ctl.MaxAdr2
        MaxAdr.Offset = ctl.MaxAdr3
        MaxAdr.BitAnzahl = ctl.MaxAdr4
        MaxAdr.ArrayIndex = ctl.MaxArrayIndex

        'minwertgrenze
        MinGrenze.GR = ctl.MinGrenz1
        MinGrenze.PV = ctl.MinGrenz2
        MinGrenze.Offset = ctl.MinGrenz3
        MinGrenze.BitAnzahl = ctl.MinGrenz4
        MinGrenze.ArrayIndex = ctl.MinGWArrayIndex


        'MaxGrenze
        MaxGrenze.GR = ctl.MaxGrenz1
        MaxGrenze.PV = ctl.MaxGrenz2
        MaxGrenze.Offset = ctl.MaxGrenz3
        MaxGrenze.BitAnzahl = ctl.MaxGrenz4
        MaxGrenze.ArrayIndex = ctl.MaxGWArrayIndex

        With Anzeige
            ' Same two-byte info text encoding as the bit switch, TextPara(5)*256+TextPara(4).
            .InfoText = CInt(ctl.TextPara(5)) * 256 + CInt(ctl.TextPara(4))
            .PVADResse = Adresse
            .MinAdresse = MinAdr
            .MaxAdresse = MaxAdr
            .MinGWAdresse = MinGrenze
            .MaxGWAdresse = MaxGrenze
            .Feldnummer = ctl.FeldNum
            .Feldname = ctl.FeldNam.Trim()
            .Left = CInt(ctl.Position1)
            .Top = CInt(ctl.Position2)
            .Width = CInt(ctl.Position3)
            .Height = CInt(ctl.Position4)
            .LayerNR = ctl.LayerNR
            ' The one-argument Color.FromArgb uses the stored integer as a full ARGB value, alpha
            ' included. The bit switch instead rebuilds its colours opaque from RGB parts.
            .BackGroundColor = Color.FromArgb(ctl.Farbwahl(0))
            .AxisColor = Color.FromArgb(ctl.Farbwahl(1))
            .MinGWColor = Color.FromArgb(ctl.Farbwahl(2))
            .MaxGWColor = Color.FromArgb(ctl.Farbwahl(3))
            .Segment = ctl.Winkel
            ' TextVote(2) sets both the number of visible values and the number of table rows, so
            ' the two always start out equal.
            .MaxValuesVisible = ctl.TextVote(2)
            .MaxTableRows = ctl.TextVote(2)
            .Mode3D = ctl.D3Darst <> 0
            .AntiAliasing = ctl.FüNull <> 0
            .AutoUpdate = ctl.Nachkomma <> 0
            .OffsetFirst = CInt(ctl.TextPara(0)) <> 0

            ' TextVote(0) and TextVote(1) hold the grid width and height.
            .GridSize = New Size(ctl.TextVote(0), ctl.TextVote(1))
            .DBName = String.Empty 'In .Aufruf wird der Name der DB definiert, die in weiterer Folge aufgerufen werden kann

            .Rounded = ctl.Rounded

            ' TextVote(5) packs ShowGrid (part 0) and Orientation (part 1). TextVote(7) packs
            ' LineWriterBehaviour (part 0) and MenuPosition (part 1).
            .ShowGrid = CBool(I2B(ctl.TextVote(5), 0))
            .Orientation = CType(I2B(ctl.TextVote(5), 1), DiagramOrientation)
            .Mode = CType(Winkel, DBReportMode)
            .View = CType(I2B(ctl.TextVote(6), 1), DBReportView)
            .LineWriterBehaviour = CType(I2B(ctl.TextVote(7), 0), LineWriterBehaviour)
            .MenuPosition = CType(I2B(ctl.TextVote(7), 1), MenuPosition)
            .GWModus = ctl.TextPara(3)

            ' The authorization levels are taken only when they lie in 0..255, because CByte would
            ' throw outside that range; other values leave the property unchanged.
            If ctl.TextVote(3) >= 0 Then
                If ctl.TextVote(3) <= 255 Then .SettingsAuthorization = CByte(ctl.TextVote(3))
            End If

            If ctl.TextVote(4) >= 0 Then
                If ctl.TextVote(4) <= 255 Then .ViewAuthorization = CByte(ctl.TextVote(4))
            End If

            ' Aufruf supplies the date format. It is checked for emptiness before trimming, so a
            ' whitespace-only Aufruf trims to "" and then falls back to the default below.
            If Not ctl.Aufruf Is Nothing Then
                If ctl.Aufruf <> String.Empty Then .DateFormatString = ctl.Aufruf.Trim
            End If

            'Den Default-Datumstring setzen, wenn kein anderer eingegeben ist.
            If (.DateFormatString Is Nothing) OrElse (.DateFormatString = String.Empty) Then .DateFormatString = "dd.MM.yyyy HH:mm:ss"

            ' Anzeigen eines bestimmten Variablen-Datentyps im Report
            If ctl.Hotkey IsNot Nothing AndAlso ctl.Hotkey <> String.Empty Then
                .DBName = ctl.Hotkey.Trim
            End If

            ' In VDF mode, Formel holds the data type number. If CInt cannot convert it, the
            ' exception is swallowed and DatenTypAnzeige keeps its value.
            If .Mode = DBReportMode.VDF Then
                ' Wenn als Mode für den Diagramm "Varimable Datentyp Anzeige (VDF)" festgelegt ist,
                ' den zugehörigen Datentyp von der Hintergrundgrafik auslesen und im Diagrammobjekt speichern
                Try
                    If ctl.Formel IsNot Nothing AndAlso ctl.Formel <> String.Empty Then
                        .DatenTypAnzeige = CInt(ctl.Formel.Trim)
                    End If
                Catch ex As Exception
                End Try
            Else
                ' Datenbankverbindung aus den Projektdaten auslesen 
                ' und dem Diagrammobjekt zuweisen
                If ctl.Formel IsNot Nothing AndAlso ctl.Formel <> String.Empty Then
                    ' In the other modes Formel names a project database connection. The name is
                    ' compared case-insensitively and the first match wins. If nothing matches,
                    ' DBConnection is not set.
                    Dim dbname As String = ctl.Formel.Trim  ' Parameter 2 aus der Grafik
                    If Projekt.DB_Connections IsNot Nothing Then
                        If Projekt.DB_Connections.Count > 0 Then
                            For i As Integer = 0 To Projekt.DB_Connections.Count - 1
                                If Not Projekt.DB_Connections(i) Is Nothing Then
                                    If String.Compare(dbname, Projekt.DB_Connections(i).Name, True) = 0 Then
                                        Dim select_string As String = Projekt.DB_Connections(i).SelectString
                                        Try
                                            ' RAW ANGEPASST
                                            If Projekt.DB_Connections(i).Use_Keyword_RAW <> "" Then
                                                select_string = select_string + Projekt.DB_Connections(i).Use_Keyword_RAW
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        .DBConnection = New DBConnection(Projekt.DB_Connections(i).Name, Projekt.DB_Connections(i).DBMS, Projekt.DB_Connections(i).Server, Projekt.DB_Connections(i).User, Projekt.DB_Connections(i).Password, Projekt.DB_Connections(i).Database, Projekt.DB_Connections(i).Schema, Projekt.DB_Connections(i).Table, Projekt.DB_Connections(i).Parameters, select_string, 0)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                    dbname = Nothing
                End If
            End If

            'Transparente Controls haben nun in der Para 0, das Bit 6 gesetzt
            If CBool(ctl.TextPara(0) And &H40) Then
                .Transparent = True
            End If
            Me.hasTransparentControls = True

        End With

        'Skalenbeschriftung
        Try
            ' Farbwahl(10..15) do not hold colours here but scale label field numbers. Each
            ' integer is split into four bytes by BitConverter, and each byte pair is combined by
            ' B2I. Entries 10..14 fill ScaleFieldNr(0..9), two per integer. Entry 15 gives the
            ' X-axis field from its first two bytes, and its last two bytes are not read.
            Dim b As Byte()
            b = BitConverter.GetBytes(ctl.Farbwahl(10))
            Anzeige.ScaleFieldNr(0) = B2I(b(0), b(1))
            Anzeige.ScaleFieldNr(1) = B2I(b(2), b(3))
            b = BitConverter.GetBytes(ctl.Farbwahl(11))
            Anzeige.ScaleFieldNr(2) = B2I(b(0), b(1))
            Anzeige.ScaleFieldNr(3) = B2I(b(2), b(3))
            b = BitConverter.GetBytes(ctl.Farbwahl(12))
            Anzeige.ScaleFieldNr(4) = B2I(b(0), b(1))
            Anzeige.ScaleFieldNr(5) = B2I(b(2), b(3))
            b = BitConverter.GetBytes(ctl.Farbwahl(13))
            Anzeige.ScaleFieldNr(6) = B2I(b(0), b(1))
            Anzeige.ScaleFieldNr(7) = B2I(b(2), b(3))
            b = BitConverter.GetBytes(ctl.Farbwahl(14))
            Anzeige.ScaleFieldNr(8) = B2I(b(0), b(1))
            Anzeige.ScaleFieldNr(9) = B2I(b(2), b(3))
            b = BitConverter.GetBytes(ctl.Farbwahl(15))
            Anzeige.XAxisScaleFieldNr = B2I(b(0), b(1))
            b = Nothing

            Anzeige.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            Anzeige.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
            Anzeige.Textparameter = New Integer(2) {ctl.TextPara(0), ctl.TextPara(1), ctl.TextPara(2)}
        Catch ex As Exception
            ' Any failure while decoding the labels or fonts only shows a message box. The report
            ' is still added and returned.
            MsgBox("DBReportProHinzufügen():" & vbNewLine & ex.ToString)
        End Try

        If Not Protokollfeld Then
            Me.Controls.Add(Anzeige)
        End If

        Return Anzeige
    End Function

    ''' <summary>
    ''' Creates a Skala from ctl. It uses the same address layout as the report, plus optional
    ''' background and current-value symbols.
    ''' </summary>
    Public Function SkalaHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Skala
        Dim SS As Skala = New Skala ' Skala

        ' Schriftart, Schriftpriorität und -größe ermitteln
        If ctl.FieldFontEx IsNot Nothing Then
            If ctl.FieldFontEx.Length > 0 Then
                SS.FieldFontEx = ctl.FieldFontEx
            End If
        End If

        ' Same two-byte info text encoding as the other builders.
        SS.InfoText = CInt(ctl.TextPara(5)) * 256 + CInt(ctl.TextPara(4))

        SS.Feldname = ctl.FeldNam.Trim()

        Dim Adresse As PVADR = New PVADR
        Dim MaxAdresse As PVADR = New PVADR
        Dim MinAdresse As PVADR = New PVADR
        Dim MinGrenze As PVADR = New PVADR
        Dim MaxGrenze As PVADR = New PVADR

        ' Adresse
        Adresse.GR = ctl.Adresse1
        Adresse.PV = ctl.Adresse2
        Adresse.Offset = ctl.Adresse3
        Adresse.BitAnzahl = ctl.Adresse4
        Adresse.ArrayIndex = ctl.BildOffset_Array

        ' min
        MinAdresse.GR = ctl.MinAdr1
        MinAdresse.PV = ctl.MinAdr2
        MinAdresse.Offset = ctl.MinAdr3
        MinAdresse.BitAnzahl = ctl.MinAdr4
        MinAdresse.ArrayIndex = ctl.MinArrayIndex

        ' max
        MaxAdresse.GR = ctl.MaxAdr1
        MaxAdresse.PV = ctl.MaxAdr2
        MaxAdresse.Offset = ctl.MaxAdr3
        MaxAdresse.BitAnzahl = ctl.MaxAdr4
        MaxAdresse.ArrayIndex = ctl.MaxArrayIndex

        'minwertgrenze
        MinGrenze.GR = ctl.MinGrenz1
        MinGrenze.PV = ctl.MinGrenz2
        MinGrenze.Offset = ctl.MinGrenz3
        MinGrenze.BitAnzahl = ctl.MinGrenz4
        MinGrenze.ArrayIndex = ctl.MinGWArrayIndex


        'MaxGrenze
        MaxGrenze.GR = ctl.MaxGrenz1
        MaxGrenze.PV = ctl.MaxGrenz2
        MaxGrenze.Offset = ctl.MaxGrenz3
        MaxGrenze.BitAnzahl = ctl.MaxGrenz4
        MaxGrenze.ArrayIndex = ctl.MaxGWArrayIndex

        With SS
            .Feldnummer = ctl.FeldNum
            ' Feldname is assigned again, this time without Trim, so the untrimmed name is the
            ' value the scale keeps.
            .Feldname = ctl.FeldNam
            .LayerNR = ctl.LayerNR
            .Left = CInt(ctl.Position1)
            .Top = CInt(ctl.Position2)
            .Width = CInt(ctl.Position3)
            .Height = CInt(ctl.Position4)
            .Mode3D = ctl.D3Darst <> 0

            ' As in the report, the colours are full ARGB integers.
            .BackColor = Color.FromArgb(ctl.Farbwahl(0))
            .ForeColor = Color.FromArgb(ctl.Farbwahl(1))
            .Color1 = Color.FromArgb(ctl.Farbwahl(2))
            .Color2 = Color.FromArgb(ctl.Farbwahl(3))
            ' Unlike the bit switch, a parsed factor of 0 is stored as it is here.
            .Faktor = [Global].ConvertString2Double(ctl.Formel.Trim())
            .Offset = ctl.Offset

            .TextNr = ctl.TextVote(0)
            .Anzeige = ctl.TextVote(7)

            ' Enum settings are cast from reused description fields: Nachkomma gives the text
            ' alignment, EinFeld the position and Passwort the current-value display. Any non-zero
            ' Winkel turns on gradient fill.
            .TextAlignment = CType(ctl.Nachkomma, SkalaTextAlign)
            .SkalaPosition = CType(ctl.EinFeld, SkalaPosition)
            .CurrentValueDisplay = CType(ctl.Passwort, LineWriterBehaviour)
            .GradientFill = ctl.Winkel <> 0

            .PVADResse = Adresse
            .MinAdresse = MinAdresse
            .MaxAdresse = MaxAdresse
            .MinGWAdresse = MinGrenze
            .MaxGWAdresse = MaxGrenze

            ' The scale position picks the rotation suffix for the current-value symbol: Left
            ' "_180", Right none, Top "_90", Bottom "_270". The background symbol never gets a
            ' suffix.
            Dim symbolPosition As String = String.Empty
            Select Case (.SkalaPosition)
                Case SkalaPosition.Left
                    symbolPosition = "_180"
                Case SkalaPosition.Right
                    ' ohne Suffix
                Case SkalaPosition.Top
                    symbolPosition = "_90"
                Case SkalaPosition.Bottom
                    symbolPosition = "_270"
            End Select

            ' A non-negative TextVote(1) names the background symbol as folder*100+file; e.g. 507
            ' loads "VISSYMBO/05/07.png" below the project folder. Path.Combine inserts the
            ' separator, so no trailing separator is needed here.
            If ctl.TextVote(1) >= 0 Then
                'Hintergrund-Symbol laden
                Dim iFeldNum As Integer = ctl.TextVote(1) Mod 100
                Dim iFeldVar As Integer = ctl.TextVote(1) \ 100
                Dim sSymbol As String = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(iFeldVar, "00") & IO.Path.DirectorySeparatorChar & Format(iFeldNum, "00") & ".png")
                .BackGroundSymbol = [Global].GetSymbolFromCache(sSymbol)
                sSymbol = Nothing
            End If

            ' The current-value symbol from TextVote(2) is loaded only when the display mode
            ' actually draws a symbol. The entry uses the same folder*100+file encoding, plus the
            ' position suffix.
            If ctl.TextVote(2) >= 0 AndAlso (.CurrentValueDisplay = LineWriterBehaviour.Symbol Or .CurrentValueDisplay = LineWriterBehaviour.SymbolAndNumericValue) Then
                'Symbol für den aktuellen Wert laden
                Dim iFeldNum As Integer = ctl.TextVote(2) Mod 100
                Dim iFeldVar As Integer = ctl.TextVote(2) \ 100
                Dim sSymbol As String = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(iFeldVar, "00") & IO.Path.DirectorySeparatorChar & Format(iFeldNum, "00") & symbolPosition & ".png")
                .CurrentValueSymbol = [Global].GetSymbolFromCache(sSymbol)
                sSymbol = Nothing
            End If
            symbolPosition = Nothing

            'Transparente Controls haben nun in der Para 0, das Bit 6 gesetzt
            If CBool(ctl.TextPara(0) And &H40) Then
                SS.Transparent = True
                Me.hasTransparentControls = True
            End If
        End With

        SS.NebenAdressenBerechnung = False
        ' Not binds more loosely than =, so this sets the flag exactly when bit 0 of TextVote(6)
        ' is set; e.g. 3 gives True and 2 gives False.
        If Not CBool((ctl.TextVote(6) And &H1)) = False Then SS.NebenAdressenBerechnung = True

        SS.Rounded = ctl.Rounded
        SS.Schriftarten = New String(2) {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        SS.Schriftgrößen = New Integer(2) {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
        SS.Textparameter = New Integer(2) {ctl.TextPara(0), ctl.TextPara(1), ctl.TextPara(2)}

        ' As with the other builders, a protocol field is built and returned but not shown on the
        ' form.
        If Not Protokollfeld Then
            Me.Controls.Add(SS)
        End If

        Return SS
    End Function

End Class
