' Turns configuration records of type CControl into live controls on this form. Each factory works
' the same way: it creates a control and copies position, size, layer, field number and name,
' fonts, colours and text parameters from the record. It derives display flags from bits of
' TextPara(0), builds symbol image paths under m_ProjectFolder, loads them through the symbol
' cache, and then adds the control to Me.Controls. Every property is set before the control is
' added. SystemfeldHinzufügen and MediafeldHinzufügen skip the add when Protokollfeld is True and
' only return the configured control. A transparent DBDataProvider or Systemfeld also sets the
' form-wide hasTransparentControls flag.
#Region "Imports"

Imports CALROZO.ModGlobal
Imports System.IO

#End Region


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls Hinzufügen/Verwalten"

#Region "DBDataProvider-Control"

    ''' <summary>
    ''' Builds a DBDataProvider with two background and two foreground colours and two symbol or
    ''' text slots. It binds the provider to the project database connection whose name matches the
    ''' record's Formel.
    ''' </summary>
    Private Function DBDataProviderHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control

        Dim DBD As New CALROZO.DBDataProvider
        Dim cTemp As Integer, iColor As Integer, i As Integer, Dateiname As String, j As Integer
        Dim z As Integer
        Dim FontName As String
        Dim iVerbindung As Integer
        With DBD
            ' TextPara(4) is the low byte and TextPara(5) the high byte. For example,
            ' TextPara(5)=1 and TextPara(4)=44 give 300 when both are below 256.
            .InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
            .LayerNR = ctl.LayerNR
            .Effects = ctl.Effect
            .Feldnummer = ctl.FeldNum
            .Feldname = ctl.FeldNam.Trim()
            .Ausrichtung = ctl.Nachkomma
            .Mode = ctl.EinFeld
            .Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
            .Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
            .Passwort = ctl.Passwort

            ' FieldFontEx is only assigned when the record holds a non-empty array; otherwise the
            ' control's FieldFontEx is left untouched.
            If ctl.FieldFontEx IsNot Nothing AndAlso ctl.FieldFontEx.Length > 0 Then
                ReDim .FieldFontEx(ctl.FieldFontEx.Length)
                .FieldFontEx = ctl.FieldFontEx
            End If

            ' Bit &H80 of TextPara(0) marks symbol display, so the text angle from TextPara(3) is
            ' applied only to text fields. Bit &H40 marks transparency.
            If (ctl.TextPara(0) And &H80) = 0 Then .TextWinkel = ctl.TextPara(3)
            If (ctl.TextPara(0) And &H40) <> 0 Then
                .Transparent = True
                hasTransparentControls = True
            End If

            'Farben zuweisen
            iColor = ctl.Farbwahl(0)
            ' Each packed Farbwahl value is split with Red, Green and Blue into an opaque colour.
            ' Indices 0 and 1 are the background colours, and 2 and 3 are the foreground colours.
            .Hintergrundfarben(0) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(1)
            .Hintergrundfarben(1) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))

            iColor = ctl.Farbwahl(2)
            .Vordergrundfarben(0) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(3)
            .Vordergrundfarben(1) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))

            .Darstellung_3D = ctl.D3Darst
            .Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            .Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
            .Textparameter(0) = ctl.TextPara(0)
            .Textparameter(1) = ctl.TextPara(1)
            .Textparameter(2) = ctl.TextPara(2)

            'Winkel für Symbol
            FontName = String.Empty
            ' Winkel 1, 2 or 3 appends _90, _180 or _270 to the symbol file name. Any other value
            ' leaves the suffix empty, so the unrotated file is used.
            Select Case ctl.Winkel
                Case 1
                    FontName = "_90"
                Case 2
                    FontName = "_180"
                Case 3
                    FontName = "_270"
            End Select

            'Symbolnamen zuweisen
            .AlsSymbol = (.Textparameter(0) And &H80) <> 0
            If .AlsSymbol Then
                ' TextVote encodes a symbol as folder*100+file. For example, 1203 with Winkel 2
                ' gives VISSYMBO\12\03_180.png under the project folder. Because the test is >= 0,
                ' a value of 0 still loads VISSYMBO\00\00.png.
                For z = 0 To 1
                    If ctl.TextVote(z) >= 0 Then
                        j = ctl.TextVote(z) Mod 100
                        cTemp = ctl.TextVote(z) \ 100
                        Dateiname = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(cTemp, "00") & IO.Path.DirectorySeparatorChar & Format(j, "00") & FontName & ".png")
                        .Symbole(z) = [Global].GetSymbolFromCache(Dateiname)
                    End If
                Next
            Else
                'Nur iTexte-Texttabelle-Nr kopieren
                For i = 0 To 1
                    ' In text mode only positive numbers are copied, so zero or negative values
                    ' leave that iFeldtexte slot unchanged.
                    If ctl.TextVote(i) > 0 Then .iFeldtexte(i) = ctl.TextVote(i)
                Next
            End If

            .Sprache = Projekt.AktuelleSprache
            .Rounded = ctl.Rounded


            ' A DBDataProvider is always marked as an input field, regardless of the record.
            .Eingabefeld = True


            'Sub-Datenverbindung?
            If ctl.Formel IsNot Nothing AndAlso ctl.Formel <> String.Empty Then
                Dim sTemp As String = ctl.Formel.Trim()
                'Alle Datenverbindungen prüfen
                If Projekt.DB_Connections IsNot Nothing AndAlso Projekt.DB_Connections.Count > 0 Then
                    ' The trimmed Formel is compared case-insensitively with each connection name,
                    ' and null entries are skipped. The first match wins; with no match,
                    ' DBConnection is not assigned here.
                    For iVerbindung = 0 To Projekt.DB_Connections.Count - 1
                        If Projekt.DB_Connections(iVerbindung) IsNot Nothing Then
                            If String.Compare(sTemp, Projekt.DB_Connections(iVerbindung).Name, True) = 0 Then
                                DBD.DBConnection = Projekt.DB_Connections(iVerbindung)
                                Exit For
                            End If
                        End If
                    Next
                End If
                sTemp = Nothing
            End If

        End With

        ' The parent background is pre-painted into the control only when pre-drawing is enabled
        ' and the record's layer is active. This happens before the control joins the form.
        If VorzeichnenFlag AndAlso IsInLayer(ctl.LayerNR) Then
            DBD.PaintParent(m_Hintergrundbild)
        End If

        Me.Controls.Add(DBD)
        Return DBD
    End Function

#End Region

#Region "LogView-Control (V11.7.0.4)"

    ''' <summary>
    ''' Builds a LogView, mapping out-of-range record values to defaults. It then calls init once
    ''' every property has been set.
    ''' </summary>
    Private Function LogViewHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control
        Dim LogView As New LogView
        With LogView
            .InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
            .LayerNR = ctl.LayerNR
            .Bildnummer = BildIndex
            .Feldnummer = ctl.FeldNum
            .Feldname = ctl.FeldNam.Trim()
            .Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
            .Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
            .Eingabefeld = True
            ' Only EinFeld 0 or 1 is taken as the mode; any other value falls back to SysLOG.
            If ctl.EinFeld >= 0 AndAlso ctl.EinFeld <= 1 Then
                LogView.Mode = ctl.EinFeld
            Else
                LogView.Mode = LogViewMode.SysLOG
            End If

            ' FüNull selects the menu mode when it is 0 or 1; anything else gives the full menu.
            If ctl.FüNull >= 0 AndAlso ctl.FüNull <= 1 Then
                LogView.MenuMode = ctl.FüNull
            Else
                LogView.MenuMode = MenuMode.FullMenu
            End If

            If ctl.Formel IsNot Nothing Then
                .DBConnectionName = ctl.Formel.Trim()
            Else
                .DBConnectionName = String.Empty
            End If

            ' Any non-zero Nachkomma switches the log to the project's database connection;
            ' DBConnectionName still holds the trimmed Formel.
            .UseProjectDBConnection = ctl.Nachkomma <> 0

            ' The Hotkey field carries the date format. An empty value or "ohne" (compared
            ' case-insensitively) sets nothing, so the check below applies dd.MM.yyyy.
            If ctl.Hotkey IsNot Nothing Then
                If ctl.Hotkey <> String.Empty Then
                    Dim sTemp As String = ctl.Hotkey.Trim()
                    If String.Compare(sTemp, "ohne", True) <> 0 Then
                        .DateFormatString = ctl.Hotkey.Trim()
                    End If
                    sTemp = Nothing
                End If
            End If
            If .DateFormatString Is Nothing OrElse .DateFormatString = String.Empty Then
                .DateFormatString = "dd.MM.yyyy"
            End If

            .Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            .Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
            .Textparameter = New Integer() {ctl.TextPara(0), ctl.TextPara(1), ctl.TextPara(2)}
            ' init comes last so that it sees the mode, connection, format and font settings
            ' already assigned.
            .init()

        End With

        Me.Controls.Add(LogView)
        Return LogView
    End Function

#End Region


#Region "SharedControls CSystemfeld, CMeldeliste"

    'Sub-Definitionen Sytemfeld oder Meldeliste
    Public Function SystemfeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control


        ' Builds a Systemfeld with three background and three foreground colours and a
        ' process-variable address. Meldeliste mode gets five text lists and up to four symbols;
        ' other modes get three symbol or text slots.
        Dim Sysfeld As New CALROZO.Systemfeld
        Dim PVADResseHeap As PVADR
        Dim cTemp As Integer, iColor As Integer, j As Integer
        Dim FontName As String
        Dim i As Integer, iSymbol As Integer
        Dim Dateiname As String, _filename As String
        Dim z As Integer
        Dim SymbolDatei As String
        Dim iText As Integer

        With Sysfeld

            .InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
            .LayerNR = ctl.LayerNR
            .Effects = ctl.Effect
            .Bildnummer = BildIndex
            .Feldnummer = ctl.FeldNum
            .Feldname = ctl.FeldNam.Trim()
            .Ausrichtung = ctl.Nachkomma
            .Passwort = ctl.Passwort

            ' The record's Adresse1..4 become group, variable, offset and bit count. No array
            ' index is set here, unlike in MediafeldHinzufügen.
            PVADResseHeap = New PVADR()
            PVADResseHeap.GR = ctl.Adresse1
            PVADResseHeap.PV = ctl.Adresse2
            PVADResseHeap.Offset = ctl.Adresse3
            PVADResseHeap.BitAnzahl = ctl.Adresse4

            Sysfeld.PVADResse = PVADResseHeap
            .Mode = CType(ctl.EinFeld, Systemfeld_Modus)
            ' Date/time, analogue clock and picture-name modes are display-only; every other mode
            ' is an input field.
            .Eingabefeld = (.Mode <> Systemfeld_Modus.DateTime AndAlso .Mode <> Systemfeld_Modus.Analoguhr AndAlso .Mode <> Systemfeld_Modus.Bildname)

            ' Aufruf supplies the trimmed date/time format only when non-empty; otherwise
            ' DateTimeFormatString keeps its prior value.
            If ctl.Aufruf IsNot Nothing AndAlso ctl.Aufruf <> String.Empty Then
                .DateTimeFormatString = ctl.Aufruf.Trim()
            End If

            ' Grouping always starts switched off here, while the write mode comes from FüNull.
            Sysfeld.FeldGruppierungModus = Systemfeld_FeldGruppierung_Modus.Aus

            Sysfeld.FeldGruppierungWriteMode = ctl.FüNull

            .Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
            .Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)

            .Passwort = ctl.Passwort

            If ctl.FieldFontEx IsNot Nothing AndAlso ctl.FieldFontEx.Length > 0 Then
                ReDim .FieldFontEx(ctl.FieldFontEx.Length)
                .FieldFontEx = ctl.FieldFontEx
            End If

            If (ctl.TextPara(0) And &H80) = 0 Then .TextWinkel = ctl.TextPara(3)
            If (ctl.TextPara(0) And &H40) <> 0 Then
                .Transparent = True
                hasTransparentControls = True
            End If

            'Farben zuweisen
            iColor = ctl.Farbwahl(0)
            ' Farbwahl 0..2 fill the three background colours and 3..5 the three foreground
            ' colours, one more of each than DBDataProvider uses.
            .Hintergrundfarben(0) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(1)
            .Hintergrundfarben(1) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(2)
            .Hintergrundfarben(2) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))

            iColor = ctl.Farbwahl(3)
            .Vordergrundfarben(0) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(4)
            .Vordergrundfarben(1) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))
            iColor = ctl.Farbwahl(5)
            .Vordergrundfarben(2) = Color.FromArgb(Red(iColor), Green(iColor), Blue(iColor))


            .Darstellung_3D = ctl.D3Darst
            .Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
            .Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}
            .Textparameter(0) = ctl.TextPara(0)
            .Textparameter(1) = ctl.TextPara(1)
            .Textparameter(2) = ctl.TextPara(2)

            'Winkel für Symbol
            FontName = String.Empty
            Select Case ctl.Winkel
                Case 1
                    FontName = "_90"
                Case 2
                    FontName = "_180"
                Case 3
                    FontName = "_270"
            End Select

            ' In Meldeliste mode, TextVote 0..4 are copied as text list numbers unconditionally,
            ' including zero or negative values.
            If .Mode = Systemfeld_Modus.Meldeliste Then
                'Da ein Sytemfeld im Einfeldmode auch Texte und Symbole besitzen kann, muss die Meldeliste-Funktion hier ignoriert werden
                .AlsSymbol = False
                'Textlistennummern zuweisen
                For i = 0 To 4
                    .iFeldtexte(i) = ctl.TextVote(i)
                Next

                'Symbolnamen zuweisen
                For iSymbol = 0 To 2
                    ' TextVote 5..7 give symbols 0..2 and are used only when positive, so 0 means
                    ' no symbol here, unlike the >= 0 test further down.
                    If ctl.TextVote(iSymbol + 5) > 0 Then
                        j = ctl.TextVote(iSymbol + 5) Mod 100
                        cTemp = ctl.TextVote(iSymbol + 5) \ 100
                        Dateiname = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(cTemp, "00") & IO.Path.DirectorySeparatorChar & Format(j, "00") & FontName & ".png")
                        .Symbole(iSymbol) = [Global].GetSymbolFromCache(Dateiname)
                    End If
                Next
                ' Offset supplies a fourth symbol. For example, 512 with Winkel 0 loads
                ' VISSYMBO\05\12.png.
                If ctl.Offset > 0 Then
                    j = ctl.Offset Mod 100
                    cTemp = ctl.Offset \ 100
                    _filename = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(cTemp, "00") & IO.Path.DirectorySeparatorChar & Format(j, "00") & FontName & ".png")
                    .Symbole(3) = [Global].GetSymbolFromCache(_filename)
                End If
            Else
                'AlsSymbol nach Textparameter 0 Bit 7 initialisieren
                .AlsSymbol = (.Textparameter(0) And &H80) <> 0
                ' Other modes choose between symbols and text exactly like DBDataProvider, but
                ' across three slots instead of two.
                If .AlsSymbol Then
                    'Symbolnamen zuweisen
                    For z = 0 To 2
                        If ctl.TextVote(z) >= 0 Then
                            j = ctl.TextVote(z) Mod 100
                            cTemp = ctl.TextVote(z) \ 100
                            SymbolDatei = Path.Combine(m_ProjectFolder, "VISSYMBO" & IO.Path.DirectorySeparatorChar & Format(cTemp, "00") & IO.Path.DirectorySeparatorChar & Format(j, "00") & FontName & ".png")
                            .Symbole(z) = [Global].GetSymbolFromCache(SymbolDatei)
                        End If
                    Next
                Else
                    'Nur iTexte-Texttabelle-Nr kopieren
                    For iText = 0 To 2
                        If ctl.TextVote(iText) > 0 Then
                            .iFeldtexte(iText) = ctl.TextVote(iText)
                        End If
                    Next
                End If
            End If

            .Sprache = Projekt.AktuelleSprache
            .Rounded = ctl.Rounded

            'Gruppenkonfiguration laden?
            If .Mode = Systemfeld_Modus.FeldGruppierung Then
                Sysfeld.LoadGroupConfig()
            End If

        End With

        'Control der Bildklasse hinzufügen
        If Protokollfeld = False Then
            Me.Controls.Add(Sysfeld)
        End If

        Return Sysfeld
    End Function

#End Region


#Region "Editbares-CControls(MediaControls) Hinzufügen/Verwalten"

    ''' <summary>
    ''' Builds a CMediaFeld whose Daten string is concatenated from several record text fields. It
    ''' wires the click handler and refreshes the control only when the control is placed on the
    ''' form.
    ''' </summary>
    Public Function MediafeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Dim Mediabox As New CMediaFeld


        With Mediabox

            .LayerNR = ctl.LayerNR

            'Effekte hinzufügen
            .Effects = ctl.Effect

            .Feldnummer = ctl.FeldNum
            .Feldname = ctl.FeldNam.Trim()


            .FüNull = ctl.FüNull

            .Passwort = ctl.Passwort

            'Transparent machen?
            If (ctl.TextPara(0) And &H80) = 0 Then
                .TextWinkel = ctl.TextPara(3)
                .Transparent = (ctl.TextPara(0) And &H40) <> 0
                If .Transparent Then
                    .Hintergrundbild = m_Hintergrundbild
                End If
            End If


            'PV-Adressen lesen und weitergeben
            Dim PVADResseHeap As New PVADR()
            PVADResseHeap.GR = ctl.Adresse1
            PVADResseHeap.PV = ctl.Adresse2
            PVADResseHeap.Offset = ctl.Adresse3
            PVADResseHeap.BitAnzahl = ctl.Adresse4
            ' Only the main address carries the array index; the min and max addresses take GR,
            ' PV, Offset and bit count alone.
            PVADResseHeap.ArrayIndex = ctl.BildOffset_Array

            'Adresse feldbezogen zuweisen
            Dim MinAdrHeap As New PVADR
            Dim MaxAdrHeap As New PVADR
            MinAdrHeap.GR = ctl.MinAdr1
            MinAdrHeap.PV = ctl.MinAdr2
            MinAdrHeap.Offset = ctl.MinAdr3
            MinAdrHeap.BitAnzahl = ctl.MinAdr4
            MaxAdrHeap.GR = ctl.MaxAdr1
            MaxAdrHeap.PV = ctl.MaxAdr2
            MaxAdrHeap.Offset = ctl.MaxAdr3
            MaxAdrHeap.BitAnzahl = ctl.MaxAdr4

            .PVADResse = PVADResseHeap
            .MinAdresse = MinAdrHeap
            .MaxAdresse = MaxAdrHeap
            .Location = New System.Drawing.Point(ctl.Position1, ctl.Position2)
            .Size = New System.Drawing.Size(ctl.Position3, ctl.Position4)
            .Darstellung_3D = ctl.D3Darst
            .Type = ctl.Nachkomma

            ' Formel, Aufruf, Hotkey and Schrift(0..2) are read without a Nothing check, so they
            ' must be non-null. Each later piece is appended only if its first character code is
            ' above 31.
            .Daten = ctl.Formel.Trim()
            If ctl.Aufruf.Length > 0 Then
                'Wenn der Text gültig anfängt, wird er an die Daten angehängt
                If Asc(Strings.Left(ctl.Aufruf, 1)) > 31 Then .Daten &= ctl.Aufruf.Trim()
            End If


            ' "ohne" is compared case-sensitively here. For example, Formel "abc", Aufruf "def",
            ' Hotkey "ohne" and Schrift(0) "Arial" produce "abcdefArial".
            If ctl.Hotkey.Length > 0 Then
                If Asc(Strings.Left(ctl.Hotkey, 1)) > 31 AndAlso ctl.Hotkey.Trim <> "ohne" Then .Daten &= ctl.Hotkey.Trim()
            End If


            ' The two default font names are skipped, so only a non-default font name becomes part
            ' of Daten.
            If ctl.Schrift(0).Length > 0 Then
                If Asc(Strings.Left(ctl.Schrift(0), 1)) > 31 And ctl.Schrift(0).Trim <> "Microsoft Sans Serif" And ctl.Schrift(0).Trim <> "MS Sans Serif" Then .Daten &= ctl.Schrift(0).Trim()
            End If

            If ctl.Schrift(1).Length > 0 Then
                If Asc(Strings.Left(ctl.Schrift(1), 1)) > 31 And ctl.Schrift(1).Trim <> "Microsoft Sans Serif" And ctl.Schrift(1).Trim <> "MS Sans Serif" Then .Daten &= ctl.Schrift(1).Trim()
            End If


            If ctl.Schrift(2).Length > 0 Then
                If Asc(Strings.Left(ctl.Schrift(2), 1)) > 31 And ctl.Schrift(2).Trim <> "Microsoft Sans Serif" And ctl.Schrift(2).Trim <> "MS Sans Serif" Then .Daten &= ctl.Schrift(2).Trim()
            End If

            .Rounded = ctl.Rounded
            'Control der Bildklasse hinzufügen
            If Protokollfeld = False Then
                Me.Controls.Add(Mediabox)
                AddHandler Mediabox.OnMediaFeldClick, AddressOf Mediafeld_Click
                Mediabox.Aktualisieren()
            End If
        End With
        Return Mediabox
    End Function

#End Region

#End Region

End Class
