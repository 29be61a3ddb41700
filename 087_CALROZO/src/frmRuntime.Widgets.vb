' Builds the runtime controls for symbol animations, time fields, date fields and recipe switches
' from stored CControl records, then handles recipe switch clicks and message signalling. Each
' builder copies the record's texts, geometry, colours and PVADR addresses onto a new control and
' calls Aktualisieren. Except for the recipe switch, each builder adds the control to Me.Controls
' only when Protokollfeld is False. A recipe switch click either goes to Rezeptur's SQL handler or
' works on recipe files in Projekt.RezeptOrdner, writing the recipe name and a command word into
' process variables. Akustikmeldung plays a sound file named after a process value, and Meldung
' forwards to the parent form or activates the status bar.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class frmRuntime
	Inherits System.Windows.Forms.Form


#Region "WIDGETS"

    ''' <summary>
    ''' Creates a symbol animation that shows one of up to eight images, chosen by the bits at its
    ''' process address, and returns it for the caller to keep.
    ''' </summary>
    Public Function SymbolAnimationHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control

        Dim Symbol As String
        Dim z As Integer, i As Integer, n As Integer
        Dim MinAdr As PVADR, MaxAdr As PVADR, MinGrenz As PVADR, MaxGrenz As PVADR

        Dim SymbolArray As CSymbolAnimation
        SymbolArray = New CSymbolAnimation

        ' InfoText combines two text parameters into one number, with TextPara(5) as the high
        ' byte. For example, TextPara(5)=2 and TextPara(4)=5 give 2*256+5 = 517.
        SymbolArray.InfoText = ctl.TextPara(5) * &H100I + CInt(ctl.TextPara(4))

        SymbolArray.LayerNR = ctl.LayerNR
        SymbolArray.Effects = ctl.Effect
        SymbolArray.Feldnummer = ctl.FeldNum
        SymbolArray.Feldname = ctl.FeldNam.Trim

        If Not Protokollfeld Then
            ' Normal fields are moved down by the status bar offset. Protocol fields keep the
            ' stored position.
            SymbolArray.Ausgangsposition = New Point(ctl.Position1, ctl.Position2 + m_statusLeisteOffset)
        Else
            SymbolArray.Ausgangsposition = New Point(ctl.Position1, ctl.Position2)
        End If
        SymbolArray.Ausgangsgröße = New Size(ctl.Position3, ctl.Position4)

        ' Symbol animations are always transparent, so the check further down always marks the
        ' form as having transparent controls.
        SymbolArray.Transparent = True

        Dim TempAddress As New PVADR
        TempAddress.GR = ctl.Adresse1
        TempAddress.PV = ctl.Adresse2
        TempAddress.Offset = ctl.Adresse3
        TempAddress.BitAnzahl = ctl.Adresse4
        TempAddress.ArrayIndex = ctl.BildOffset_Array

        MinAdr = New PVADR
        MaxAdr = New PVADR
        MinGrenz = New PVADR
        MaxGrenz = New PVADR
 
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

        SymbolArray.PVADResse = TempAddress
        SymbolArray.MinAdresse = MinAdr
        SymbolArray.MaxAdresse = MaxAdr
        SymbolArray.MinGWAdresse = MinGrenz
        SymbolArray.MaxGWAdresse = MaxGrenz

        Dim CountSymbols As Integer
        CountSymbols = 8

        ' The image count follows the bit width: 0 bits give 1 image, 1 bit gives 2, 2 bits give
        ' 4, and 3 or more bits stay at 8. Symbole must have room for at least CountSymbols
        ' entries.
        If SymbolArray.PVADResse.BitAnzahl < 3 Then
            CountSymbols = CInt(2 ^ SymbolArray.PVADResse.BitAnzahl)
        End If

        Dim hasMask As Boolean
        hasMask = False

        For z = 0 To CountSymbols - 1
            ' Each TextVote entry packs a folder number and an image number as folder*100+image.
            ' For example, 1203 gives folder 12 and image 3, which loads VISSYMBO\12\03.png under
            ' the project folder.
            n = ctl.TextVote(z) Mod 100I
            i = ctl.TextVote(z) \ 100I

            Symbol = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & _
                 i.ToString("D2") & IO.Path.DirectorySeparatorChar & n.ToString("D2") & _
                  ".png"

            ' Images are fetched through GetSymbolFromCache by full path. The same path is
            ' requested again for every control that uses that symbol.
            SymbolArray.Symbole(z) = GetSymbolFromCache(Symbol)

        Next

        SymbolArray.Darstellung_3D = CBool(ctl.D3Darst)
        SymbolArray.Rounded = ctl.Rounded

        If SymbolArray.Transparent = True Then
            hasTransparentControls = True
        End If

        If hasMask Then


            SymbolArray.Hintergrundbild = GetTransparentBackground(New Rectangle(SymbolArray.Left, SymbolArray.Top - m_statusLeisteOffset, SymbolArray.Width, SymbolArray.Height))
            SymbolArray.Hintergrundbild = m_Hintergrundbild

        Else
        End If

        ' Aktualisieren runs before the control is added to the form, so its first state is set up
        ' before it is shown.
        SymbolArray.Aktualisieren()

        If hasMask Then
            SymbolArray.Hintergrundbild = GetTransparentBackground(New Rectangle(SymbolArray.Left, SymbolArray.Top - m_statusLeisteOffset, SymbolArray.Width, SymbolArray.Height))

        End If

        ' Protocol fields are built but not placed on this form. The caller only gets them through
        ' the return value.
        If Not Protokollfeld Then
            Me.Controls.Add(SymbolArray)
        End If


        Return SymbolArray

    End Function

    ''' <summary>
    ''' Creates a time display or input field from a CControl record and returns it.
    ''' </summary>
    Public Function ZeitHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim MinAdr As PVADR, MaxAdr As PVADR

        Dim ZeitArray As CZeit
        ZeitArray = New CZeit

        ZeitArray.InfoText = ctl.TextPara(5) * &H100I + CInt(ctl.TextPara(4))

        ZeitArray.LayerNR = ctl.LayerNR

        ZeitArray.Effects = ctl.Effect
        ZeitArray.Feldnummer = ctl.FeldNum
        ZeitArray.Feldname = ctl.FeldNam.Trim

        ' Unlike the symbol animation, the position is used as stored, with no status bar offset.
        ZeitArray.Location = New Point(ctl.Position1, ctl.Position2)
        ZeitArray.Size = New Size(ctl.Position3, ctl.Position4)

        ZeitArray.Passwort = ctl.Passwort

        ZeitArray.TextWinkel = ctl.TextPara(3)
        ' Transparency is bit 6 of TextPara(0). Integer division by &H40 happens before And, so
        ' &H41 gives 65\64 = 1, and 1 And 1 makes it True.
        ZeitArray.Transparent = CBool(ctl.TextPara(0) \ &H40I And &H1)

        If ZeitArray.Transparent = True Then
            hasTransparentControls = True
        End If

        Dim TempAddress As New PVADR
        TempAddress.GR = ctl.Adresse1
        TempAddress.PV = ctl.Adresse2
        TempAddress.Offset = ctl.Adresse3
        TempAddress.BitAnzahl = ctl.Adresse4
        TempAddress.ArrayIndex = ctl.BildOffset_Array

        MinAdr = New PVADR
        MaxAdr = New PVADR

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

        ZeitArray.PVADResse = TempAddress
        ZeitArray.MinAdresse = MinAdr
        ZeitArray.MaxAdresse = MaxAdr

        Dim Farbe As Integer
        Farbe = ctl.Farbwahl(0)

        ' Only the red, green and blue parts of the stored colour are used. FromArgb with three
        ' arguments makes the colour fully opaque.
        ZeitArray.Hintergrundfarbe = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

        Farbe = ctl.Farbwahl(1)

        ZeitArray.Vordergrundfarbe = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        ' The three fonts, sizes and text parameters are copied index by index. CControl must
        ' supply at least three entries for each.
        ZeitArray.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        ZeitArray.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        ZeitArray.Textparameter(0) = ctl.TextPara(0)
        ZeitArray.Textparameter(1) = ctl.TextPara(1)
        ZeitArray.Textparameter(2) = ctl.TextPara(2)

        ZeitArray.Sprache = Projekt.AktuelleSprache

        ZeitArray.Eingabefeld = CBool(ctl.EinFeld)
        ZeitArray.Darstellung_3D = CBool(ctl.D3Darst)
        ZeitArray.Rounded = ctl.Rounded
        ZeitArray.ArrayItem = ctl.BildOffset_Array

        ZeitArray.FieldgroupableBlocked = ctl.FieldGroupableBlocked

        ' A click handler is attached only to input fields, so display-only fields ignore clicks
        ' here.
        If ZeitArray.Eingabefeld Then
            AddHandler ZeitArray.Click, New System.EventHandler(AddressOf Zeit_Click)
        End If

        ' For protocol fields the time control is neither refreshed nor painted. Only the date
        ' builder below does these steps regardless of Protokollfeld.
        If Not Protokollfeld Then
            ZeitArray.Aktualisieren()
            ' And does not short-circuit here, so IsInLayer is evaluated even when VorzeichnenFlag
            ' is False. The background is painted only for controls in the current layer.
            If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
                ZeitArray.PaintParent(m_Hintergrundbild)
            End If
            Me.Controls.Add(ZeitArray)
        End If


        Return ZeitArray

    End Function

    ''' <summary>
    ''' Creates a date display or input field. The steps match the time field, but refresh,
    ''' background painting and the click handler also run for protocol fields.
    ''' </summary>
    Public Function DatumHinzufügen(ByVal ctl As CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim Farbe As Integer

        Dim DatumArray As CDatum
        DatumArray = New CDatum

        DatumArray.InfoText = ctl.TextPara(5) * &H100I + CInt(ctl.TextPara(4))

        DatumArray.Feldnummer = ctl.FeldNum
        DatumArray.LayerNR = ctl.LayerNR
        DatumArray.LayerNR = ctl.LayerNR
        DatumArray.Effects = ctl.Effect
        DatumArray.Feldname = ctl.FeldNam.Trim

        DatumArray.Location = New Point(ctl.Position1, ctl.Position2)
        DatumArray.Size = New Size(ctl.Position3, ctl.Position4)

        DatumArray.Passwort = ctl.Passwort

        ' When bit 7 of TextPara(0) is set, text angle and transparency are not applied. For
        ' example, &HC0 leaves Transparent unchanged even though bit 6 is set.
        If ctl.TextPara(0) And 128I Then
        Else
            DatumArray.TextWinkel = ctl.TextPara(3)
            DatumArray.Transparent = CBool(ctl.TextPara(0) \ &H40I And &H1)

            If DatumArray.Transparent = True Then
                hasTransparentControls = True
            End If
        End If

        Dim TempAddress As New PVADR
        TempAddress.GR = ctl.Adresse1
        TempAddress.PV = ctl.Adresse2
        TempAddress.Offset = ctl.Adresse3
        TempAddress.BitAnzahl = ctl.Adresse4
        TempAddress.ArrayIndex = ctl.BildOffset_Array

        Dim MinAdr As New PVADR
        Dim MaxAdr As New PVADR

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

        DatumArray.PVADResse = TempAddress
        DatumArray.MinAdresse = MinAdr
        DatumArray.MaxAdresse = MaxAdr


        Farbe = ctl.Farbwahl(0)

        DatumArray.Hintergrundfarbe = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))

        Farbe = ctl.Farbwahl(1)

        DatumArray.Vordergrundfarbe = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        DatumArray.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        DatumArray.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        DatumArray.Textparameter(0) = ctl.TextPara(0)
        DatumArray.Textparameter(1) = ctl.TextPara(1)
        DatumArray.Textparameter(2) = ctl.TextPara(2)

        DatumArray.Sprache = Projekt.AktuelleSprache

        DatumArray.Eingabefeld = CBool(ctl.EinFeld)
        DatumArray.Darstellung_3D = CBool(ctl.D3Darst)
        DatumArray.Rounded = ctl.Rounded
        DatumArray.ArrayItem = ctl.BildOffset_Array

        DatumArray.FieldgroupableBlocked = ctl.FieldGroupableBlocked

        DatumArray.Aktualisieren()

        
        If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
            DatumArray.PaintParent(m_Hintergrundbild)
        End If

        ' The Datum_Click handler is attached even for protocol fields that are never added to
        ' this form.
        If DatumArray.Eingabefeld Then

            AddHandler DatumArray.Click, New System.EventHandler(AddressOf Datum_Click)
        End If

        If Not Protokollfeld Then
            Me.Controls.Add(DatumArray)
        End If


        Return DatumArray
    End Function


    ''' <summary>
    ''' Add a RECEPTURE / REZEPTUR / RECIPE SWITCH
    ''' </summary>
    Public Function RezeptSchalterHinzufügen(ByVal ctl As CControl) As Control

        Dim i As Integer, RzpTextNummer As Integer
        Dim y As Integer
        Dim Angewinkelt As String

        Dim RezeptSchalterArray As CRezeptSchalter
        RezeptSchalterArray = New CRezeptSchalter

        RezeptSchalterArray.InfoText = ctl.TextPara(5) * &H100I + CInt(ctl.TextPara(4))

        ' FieldFontEx is taken over only when the record holds a non-empty array. When it is
        ' Nothing or empty, the switch keeps its own value.
        If ctl.FieldFontEx Is Nothing Then
        ElseIf ctl.FieldFontEx.Length > 0 Then
                ReDim RezeptSchalterArray.FieldFontEx(ctl.FieldFontEx.Length)
                RezeptSchalterArray.FieldFontEx = ctl.FieldFontEx
        End If

        RezeptSchalterArray.LayerNR = ctl.LayerNR

        RezeptSchalterArray.Effects = ctl.Effect
        RezeptSchalterArray.Feldnummer = ctl.FeldNum
        RezeptSchalterArray.Feldname = ctl.FeldNam.Trim

        ' Field types 10, 11 and 12 map to save, load and delete. Any other type leaves Funktion
        ' at its default.
        Select Case ctl.Feldtyp
            Case 10 : RezeptSchalterArray.Funktion = CRezeptSchalter.SchalterFunktion.Speichern
            Case 11 : RezeptSchalterArray.Funktion = CRezeptSchalter.SchalterFunktion.Laden
            Case 12 : RezeptSchalterArray.Funktion = CRezeptSchalter.SchalterFunktion.Löschen
        End Select


        RezeptSchalterArray.Passwort = ctl.Passwort
        If ctl.TextPara(0) And 128I Then
        Else
            RezeptSchalterArray.TextWinkel = ctl.TextPara(3)
        End If

        ' Adresse1 becomes the segment number. The click handler uses it to index
        ' Projekt.Rezept1..3, and as Segment+1 in the ".R" file extension.
        RezeptSchalterArray.Segment = ctl.Adresse1
        RezeptSchalterArray.FüNull = ctl.FüNull
        ' Nachkomma selects the overwrite behaviour: 0 means Yes, 2 means No, and any other value,
        ' such as 1, means Ask.
        Select Case ctl.Nachkomma
            Case 0 : RezeptSchalterArray.Überschreiben = OverwriteRecipeMode.Yes
            Case 2 : RezeptSchalterArray.Überschreiben = OverwriteRecipeMode.No
            Case Else : RezeptSchalterArray.Überschreiben = OverwriteRecipeMode.Ask
        End Select

        RezeptSchalterArray.Location = New Point(ctl.Position1, ctl.Position2)
        RezeptSchalterArray.Size = New Size(ctl.Position3, ctl.Position4)

        ' Unlike the time and date builders, Transparent is only ever set to True here. When bit 6
        ' is clear, the control's default is kept.
        If (ctl.TextPara(0) \ &H40I And &H1) Then
            RezeptSchalterArray.Transparent = True
            hasTransparentControls = True
        End If

        Dim Farbe As Integer

        Farbe = ctl.Farbwahl(0)
        ' The background comes from Farbwahl(0). The two foreground colours come from Farbwahl(2)
        ' and Farbwahl(3).
        RezeptSchalterArray.Hintergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(1)
        Farbe = ctl.Farbwahl(2)
        RezeptSchalterArray.Vordergrundfarben(0) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(3)
        RezeptSchalterArray.Vordergrundfarben(1) = Color.FromArgb(Red(Farbe), Green(Farbe), Blue(Farbe))
        Farbe = ctl.Farbwahl(10)
        RezeptSchalterArray.Darstellung_3D = CBool(ctl.D3Darst)
        RezeptSchalterArray.Schriftarten = New String() {ctl.Schrift(0), ctl.Schrift(1), ctl.Schrift(2)}
        RezeptSchalterArray.Schriftgrößen = New Integer() {ctl.TextHöhe(0), ctl.TextHöhe(1), ctl.TextHöhe(2)}

        RezeptSchalterArray.Textparameter(0) = ctl.TextPara(0)
        RezeptSchalterArray.Textparameter(1) = ctl.TextPara(1)
        RezeptSchalterArray.Textparameter(2) = ctl.TextPara(2)

        ' The rotation code picks a file name suffix: 1, 2 and 3 give _90, _180 and _270, and any
        ' other value gives no suffix. For example, TextVote(0)=305 with Winkel 2 loads
        ' VISSYMBO\03\05_180.png.
        Angewinkelt = ""
        Select Case ctl.Winkel
            Case 1 : Angewinkelt = "_90"
            Case 2 : Angewinkelt = "_180"
            Case 3 : Angewinkelt = "_270"
        End Select

        ' Bit 7 of TextPara(0) switches between two images, one per TextVote entry, and plain text
        ' taken from text numbers.
        If (RezeptSchalterArray.Textparameter(0) And 128I) Then
            Dim sSymbol As String
            RezeptSchalterArray.AlsSymbol = True
            For i = 0 To 1
                y = ctl.TextVote(i) Mod 100I
                RzpTextNummer = ctl.TextVote(i) \ 100I
                sSymbol = ""

                sSymbol = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & _
                                 RzpTextNummer.ToString("D2") & IO.Path.DirectorySeparatorChar & y.ToString("D2") & Angewinkelt & _
                                  ".png"

                RezeptSchalterArray.Symbole(i) = GetSymbolFromCache(sSymbol)
            Next

        Else
            RezeptSchalterArray.AlsSymbol = False

            If Projekt.ProjektEditorVersion > &HB020001 Then
                RezeptSchalterArray.Ausrichtung = ctl.Nachkomma 'Ausrichtung
            Else
                RezeptSchalterArray.Ausrichtung = TextAlignment.Zentriert
            End If
            RezeptSchalterArray.Ausrichtung = TextAlignment.Zentriert
            For i = 0 To 1
                RzpTextNummer = CInt(ctl.TextVote(i))
                ' Only positive text numbers are assigned. A zero or negative TextVote leaves that
                ' iFeldtexte entry as it was.
                If RzpTextNummer > 0 Then
                    RezeptSchalterArray.iFeldtexte(i) = RzpTextNummer
                End If
            Next
        End If

        ' A recipe switch is always an input field, whatever EinFeld holds.
        RezeptSchalterArray.Eingabefeld = True

        RezeptSchalterArray.Sprache = Projekt.AktuelleSprache

        RezeptSchalterArray.Rounded = ctl.Rounded

        If VorzeichnenFlag And IsInLayer(ctl.LayerNR) Then
            RezeptSchalterArray.PaintParent(m_Hintergrundbild)
        End If

        Me.Controls.Add(RezeptSchalterArray)

        ' The click handler is connected only when Projekt.Rezept is 1. Otherwise clicking the
        ' switch starts none of the recipe actions below.
        If (Projekt.Rezept = 1) Then
            AddHandler RezeptSchalterArray.OnRezeptSchalterClick, AddressOf OnRezeptSchalterClick
        End If

        Return RezeptSchalterArray

    End Function

  
    ''' <summary>
    ''' Runs a recipe save, load or delete for the clicked switch's segment, then reports the input
    ''' through EingabeErfolgt. Leaving early through a failed password check or a load error skips
    ''' that report.
    ''' </summary>
    Private Sub OnRezeptSchalterClick(ByVal sender As CRezeptSchalter, ByVal Aktion As CRezeptSchalter.SchalterFunktion, ByVal Segment As Integer)


        Dim PVAd1 As PVADR
        Dim hPV As PVADR
        Dim hSegmentStatus As Integer

        Dim lPV As PVADR

        'Schaltervorgang nach außen in  Meldefenster funken
        AktuellesEingabeFeld = sender.Feldnummer


        ' Rights are checked only when the field has a password level above 0 and password
        ' management is on. Without rights, nothing is done or reported.
        If sender.Passwort > 0 And Projekt.PasswortVerwaltung = 1 Then
            If Not BerechtigungVorhanden(sender.Passwort) Then
                Exit Sub
            End If
        End If

        ' Bit 1 of Protok8(0) hands the whole action to the SQL recipe handler, with the one-based
        ' segment. Otherwise recipes are handled as files.
        If (Projekt.Protok8(0) And 2I) Then
            Rezeptur.RezeptSchalterClick_SQL(Aktion, Segment + 1, m_iBildIndex, sender.Feldnummer, sender.Feldname, sender.Überschreiben)

        Else

            Dim Rezepturpath As String
            Dim a As Integer
            Dim FFolder As String
            Dim NewRezeptName As String

            Rezepturpath = ""
            ' Folder paths longer than 30 characters are shortened to their last directory name
            ' for the dialog. For example, a long path ending in \Rezepte\ first loses the
            ' trailing separator. The loop then scans back to the previous separator and keeps
            ' "Rezepte". If no separator is found, Rezepturpath stays empty.
            If Projekt.RezeptOrdner.Length > 0 Then
                FFolder = Projekt.RezeptOrdner
                If FFolder.Length > 30 Then
                    If Microsoft.VisualBasic.Right(FFolder, 1) = System.IO.Path.DirectorySeparatorChar Then
                        FFolder = Microsoft.VisualBasic.Left(FFolder, FFolder.Length - 1)
                    End If
                    For a = FFolder.Length To 1 Step -1
                        If Microsoft.VisualBasic.Mid(FFolder, a, 1) = System.IO.Path.DirectorySeparatorChar Then
                            Rezepturpath = Microsoft.VisualBasic.Right(FFolder, FFolder.Length - a)
                            Exit For
                        End If
                    Next
                Else
                    Rezepturpath = FFolder
                End If
            End If

            Select Case Aktion
                Case CRezeptSchalter.SchalterFunktion.Laden
                    Try
                        Dim PopupTop As Integer
                        Dim PopupLeft As Integer

                        ' The popup is kept inside a 320x240 area of the form. For example, with
                        ' Me.Height 600 and a computed top of 500, the top becomes 600-240 = 360.
                        PopupTop = Me.Top + sender.Top
                        If PopupTop + 240 > Me.Height Then
                            PopupTop = Me.Height - 240
                        End If

                        PopupLeft = Me.Left + sender.Left
                        If PopupLeft + 320 > Me.Width Then
                            PopupLeft = Me.Width - 320
                        End If

                        Dim Suchtext As String
                        Suchtext = ""

                        ' Bit 0 of Protok8(0) selects .mdb recipe files. Otherwise the extension
                        ' is .R followed by the one-based segment, for example "*.R1" for segment
                        ' 0.
                        If (Projekt.Protok8(0) And 1I) Then
                            Suchtext = "*.mdb"
                        Else
                            Suchtext = "*.R" & (Segment + 1).ToString()
                        End If

                        Dim DlgAuswahl As New frmDateiAuswahl(Projekt.RezeptOrdner, Suchtext, Rezepturpath, New Point(PopupLeft, PopupTop), Segment + 1)
                        Dim Antwort As DialogResult = DlgAuswahl.ShowDialog()

                        If Antwort = Windows.Forms.DialogResult.OK Then
                            If DlgAuswahl.Dateiname.Trim.Length > 0 Then
                                NewRezeptName = Projekt.RezeptOrdner & DlgAuswahl.Dateiname

                                ' The name area starts two PVs after the segment's command word.
                                ' Its bit width is 16 bits per name word, and each word holds two
                                ' characters.
                                hPV.GR = Projekt.Rezept1(Segment)
                                hPV.PV = Projekt.Rezept2(Segment) + 2
                                hPV.Offset = Projekt.Rezept3(Segment)
                                hPV.BitAnzahl = &HA0I
                                hPV.BitAnzahl = (16S * AnzahlRezeptNameWorte)


                                ' The chosen file name, without its extension, is padded with
                                ' spaces and cut to exactly AnzahlRezeptNameWorte*2 characters.
                                ' With 8 words, "MIX" becomes "MIX" followed by 13 spaces.
                                SchreibeASCII(Microsoft.VisualBasic.Left(System.IO.Path.GetFileNameWithoutExtension(DlgAuswahl.Dateiname) & Space(AnzahlRezeptNameWorte * 2), AnzahlRezeptNameWorte * 2), hPV, -1)

                                ' The name is written before the command word. That way the name
                                ' is already in place when the load command word changes.
                                hPV.PV = Projekt.Rezept2(Segment)
                                hPV.BitAnzahl = 16S
                                SchreibePV16(&H4C41, hPV, -1)

                                With sender
                                    SysLog(2, "LOAD RECEPT " & DlgAuswahl.Dateiname, m_iBildIndex, .Feldnummer, .Feldname, "", "", "")
                                End With
                            End If
                        End If
                    Catch ex As Exception
                        ' A load error shows a message and leaves the handler, so EingabeErfolgt
                        ' is not called.
                        MsgBox("Recipe not loaded" & vbCrLf & ex.Message)
                        Exit Sub
                    End Try

                Case CRezeptSchalter.SchalterFunktion.Speichern
                    Try
                        ' This uses the same name address as the load branch: Rezept2(Segment)+2,
                        ' with 16 bits per name word.
                        PVAd1.GR = Projekt.Rezept1(Segment)
                        PVAd1.PV = Projekt.Rezept2(Segment) + 2
                        PVAd1.Offset = Projekt.Rezept3(Segment)
                        PVAd1.BitAnzahl = &HA0I     'Rezepturname
                        PVAd1.BitAnzahl = (16S * AnzahlRezeptNameWorte)
                        Dim oldRezeptname As String
                        ' A space is appended before trimming, so the result is never Nothing.
                        ' Trailing spaces and NUL characters are removed, and the name is
                        ' uppercased to pre-fill the input dialog.
                        oldRezeptname = LeseASCII(PVAd1, -1, True) & " "
                        oldRezeptname = oldRezeptname.TrimEnd(" "c, ChrW(0))
                        oldRezeptname = oldRezeptname.ToUpper

                        Dim frmL As New frmAlpha(oldRezeptname, AnzahlRezeptNameWorte * 2)
                        frmL.Text = sender.Beschriftung
                        ' And evaluates both sides, so Zeichenfolge is read even when the dialog
                        ' is cancelled. Saving goes ahead only on OK with a non-blank name.
                        If frmL.ShowDialog() = Windows.Forms.DialogResult.OK And frmL.Zeichenfolge.Trim.Length > 0 Then

                            ' CheckFileName returns an empty string for a usable name. Otherwise
                            ' it returns the offending characters, which are shown in the message
                            ' below.
                            Dim gültig As String = CheckFileName(frmL.Zeichenfolge)

                            If gültig = "" Then

                                Dim RzptName As String = Microsoft.VisualBasic.Left(frmL.Zeichenfolge & Space(AnzahlRezeptNameWorte * 2), AnzahlRezeptNameWorte * 2)

                                Dim ext As String = ""
                                If (Projekt.Protok8(0) And 1I) Then
                                    ext = ".mdb"
                                Else
                                    ext = ".R" & (Segment + 1).ToString()
                                End If

                                ' The existence check uses the trimmed name plus extension inside
                                ' RezeptOrdner. The padded name is what gets written to the
                                ' process variables.
                                Dim zln As String = Projekt.RezeptOrdner & RzptName.Trim() & ext

                                Dim fExisterRezeptSchon As Boolean = File.Exists(zln)
                                If fExisterRezeptSchon Then
                                    ' When a file of that name already exists, a confirmation with
                                    ' mode 2 must be answered with OK. Cancelling writes nothing.
                                    Dim DlgGo As New frmRezeptSicherheitsAbfrage(2, RzptName)
                                    Dim Antwort As DialogResult = DlgGo.ShowDialog()

                                    If Antwort = Windows.Forms.DialogResult.OK Then
                                        ' PVAd1 still points at the name area here. It is then
                                        ' moved to the command word address with a 16-bit width.
                                        SchreibeASCII(RzptName, PVAd1, -1)
                                        PVAd1.PV = Projekt.Rezept2(Segment)
                                        PVAd1.BitAnzahl = 16S
                                        SchreibePV16(&H5350, PVAd1, -1)

                                        With sender
                                            SysLog(2, "SAVE RECEPT " & frmL.Zeichenfolge, m_iBildIndex, .Feldnummer, .Feldname, "", "", "")
                                        End With
                                    End If
                                Else
                                    SchreibeASCII(RzptName, PVAd1, -1)
                                    PVAd1.PV = Projekt.Rezept2(Segment)
                                    PVAd1.BitAnzahl = 16S
                                    SchreibePV16(&H5350, PVAd1, -1)

                                    With sender
                                        SysLog(2, "SAVE RECEPT " & frmL.Zeichenfolge, m_iBildIndex, .Feldnummer, .Feldname, "", "", "")
                                    End With


                                End If
                            Else
                                MsgBox("Bad Filename, contains character" & vbCrLf & gültig & vbCrLf & "Nothing saved!!")
                            End If
                        End If

                    Catch ex As Exception
                        ' A save error only shows a message. The handler then continues, and
                        ' EingabeErfolgt is still called.
                        MsgBox("Recipe not saved" & vbCrLf & ex.Message & vbCrLf & "Nothing saved!!")
                    Finally

                    End Try

                Case CRezeptSchalter.SchalterFunktion.Löschen
                    Try
                        Dim PopupTop As Integer
                        Dim PopupLeft As Integer

                        PopupTop = Me.Top + sender.Top
                        If PopupTop + 240 > Me.Height Then
                            PopupTop = Me.Height - 240
                        End If

                        PopupLeft = Me.Left + sender.Left
                        If PopupLeft + 320 > Me.Width Then
                            PopupLeft = Me.Width - 320
                        End If

                        Dim Suchtext As String
                        Suchtext = ""

                        If (Projekt.Protok8(0) And 1I) Then
                            Suchtext = "*.mdb"
                        Else
                            Suchtext = "*.R" & (Segment + 1).ToString()
                        End If

                        Dim DlgAuswahl As New frmDateiAuswahl(Projekt.RezeptOrdner, Suchtext, Rezepturpath, New Point(PopupLeft, PopupTop), Segment + 1)
                        Dim Antwort As DialogResult = DlgAuswahl.ShowDialog()
                        If Antwort = Windows.Forms.DialogResult.OK Then
                            ' Deletion needs the file to exist and a confirmation with mode 1.
                            Dim DateiName As String = Projekt.RezeptOrdner & DlgAuswahl.Dateiname
                            If File.Exists(DateiName) Then
                                Dim DlgGo As New frmRezeptSicherheitsAbfrage(1, System.IO.Path.GetFileNameWithoutExtension(DateiName))
                                Antwort = DlgGo.ShowDialog()
                                If Antwort = Windows.Forms.DialogResult.OK Then
                                    File.Delete(DateiName)

                                    With sender
                                        SysLog(2, "DELETE RECEPT " & DateiName, m_iBildIndex, .Feldnummer, .Feldname, "", "", "")
                                    End With

                                End If
                                DlgGo = Nothing
                            End If
                        End If
                    Catch ex As Exception
                        ' An exception while deleting puts &H46 into the status. Otherwise
                        ' hSegmentStatus stays 0.
                        hSegmentStatus = &H46I
                    Finally
                        ' The Finally block writes a 32-bit value to the segment's command address
                        ' after every delete attempt. This includes a cancelled dialog, a missing
                        ' file and an error.
                        lPV.GR = Projekt.Rezept1(Segment)
                        lPV.PV = Projekt.Rezept2(Segment)
                        lPV.Offset = 0S
                        lPV.BitAnzahl = &H20I
                        SchreibePV32(0I, CShort(hSegmentStatus), lPV)
                    End Try

            End Select

        End If


        ' This runs after every action path except the early exits for missing rights and load
        ' errors.
        EingabeErfolgt(sender.Feldnummer) 'wo auch immer das auch hingehört


    End Sub

#End Region


#Region "AKUSTIK"
    ''' <summary>
    ''' Plays the sound for a process value: first &lt;value&gt;.mp3, then &lt;value&gt;.wav in the
    ''' message archive folder. The path is built by direct concatenation, so MeldeArchiv must end
    ''' with a separator.
    ''' </summary>
    Private Sub Akustikmeldung(ByVal PVWert As Short)
        ' Nothing is played while VisualNotificationsEnabled is False.
        If Not VisualNotificationsEnabled Then Return

        Try
            Dim dir As String = Projekt.MeldeArchiv

            ' For example, PVWert 12 looks for dir & "12.mp3" first and falls back to dir &
            ' "12.wav".
            Dim soundFile As String = dir & PVWert.ToString & ".mp3"
            If (File.Exists(soundFile)) Then
                ' The mp3 file is started as its own process, with the file itself as FileName.
                ' Using disposes the Process object right after Start, without waiting for
                ' playback to finish.
                Using pi As New Process
                    With pi.StartInfo
                        .FileName = soundFile
                        .Arguments = ""
                    End With
                    pi.Start()
                End Using

            Else : soundFile = dir & PVWert.ToString & ".wav"
                If (File.Exists(soundFile)) Then
                    ' The wav file is played through PlaySound only if it exists. A missing file
                    ' plays nothing.
                    PlaySound(soundFile, &H20001I)
                End If
            End If

            Return
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Signals a pending message. Inside a picture-in-picture form the call is forwarded to the
    ''' parent form. Otherwise the status bar is only affected when StatusleisteOnTop is set.
    ''' </summary>
    Public Sub Meldung()


        If m_bBildImBild Then
            m_ParentForm.Meldung()
        Else

            If StatusleisteOnTop Then
                ' The status bar is shown, brought to the front and moved to the desktop origin
                ' only when the project uses one. Blinking and the pending flag are set either
                ' way.
                If Projekt.OhneStatusleiste = 0 Then
                    Me.m_statusleiste.Show()
                    Me.m_statusleiste.BringToFront()
                    Me.m_statusleiste.Location = New Point(glb_DesktopX, glb_DesktopY)
                End If
                Me.m_statusleiste.Blinken = True
                Me.m_statusleiste.MeldungStehtAn = True
            End If
        End If

    End Sub

End Class
