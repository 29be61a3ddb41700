Option Strict Off
Option Explicit On

Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a needle gauge from a field definition: value, min and max address, the background
    ''' symbol from TextVote(0), needle length TextVote(1), needle width TextVote(2), the hidden
    ''' inner part FüNull, the display type Nachkomma and the needle colour Farbwahl(0).
    ''' </summary>
    Public Function KreisZeigerHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim c As New CKreisZeiger
        Dim lngGrafikFarbe As Integer

        ' InfoText is two bytes: TextPara(5) is the high byte and TextPara(4) the low byte.
        c.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        c.LayerNR = ctl.LayerNR
        c.Effects = ctl.Effect
        c.Feldnummer = ctl.FeldNum
        c.Feldname = ctl.FeldNam.Trim
        c.Location = New System.Drawing.Point(CInt(ctl.Position1), CInt(ctl.Position2))
        c.Size = New System.Drawing.Size(CInt(ctl.Position3), CInt(ctl.Position4))
        c.Passwort = ctl.Passwort
        ' Bit 64 of TextPara(0) marks the gauge as transparent.
        c.Transparent = CBool(ctl.TextPara(0) And CLng(64))

        Dim _PVADResse As New PVADR
        Dim _MinAdresse As New PVADR
        Dim _MaxAdresse As New PVADR

        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array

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

        ' A factor of 0 is treated as 1, so the value is shown unscaled.
        c.Faktor = ConvertString2Double(ctl.Formel.Trim)
        If c.Faktor = 0 Then c.Faktor = 1
        c.Offset = ctl.Offset

        c.UnsichtbarerBereich = ctl.FüNull
        c.Winkel = ctl.Winkel
        c.AnzeigeTyp = ctl.Nachkomma
        c.Zeigerlänge = ctl.TextVote(1)
        c.Zeigerbreite = ctl.TextVote(2)
        c.Darstellung_3D = CBool(ctl.D3Darst)

        lngGrafikFarbe = ctl.Farbwahl(0)
        c.ForeColor = Color.FromArgb(Red(lngGrafikFarbe), Green(lngGrafikFarbe), Blue(lngGrafikFarbe))

        ' The background symbol: folder * 100 + symbol, e.g. 1401 gives VISSYMBO\14\01.png; a
        ' negative number means no symbol. Winkel 1 to 3 selects the rotated file.
        Dim Drehung As String = ""
        Select Case ctl.Winkel
            Case 1
                Drehung = "_90"
            Case 2
                Drehung = "_180"
            Case 3
                Drehung = "_270"
        End Select
        If ctl.TextVote(0) >= 0 Then
            Dim SymbolPfad As String = m_ProjectFolder & "VISSYMBO" & IO.Path.DirectorySeparatorChar & (ctl.TextVote(0) \ 100).ToString("D2") & IO.Path.DirectorySeparatorChar & (ctl.TextVote(0) Mod 100).ToString("D2") & Drehung & ".png"
            c.Symbole(0) = [Global].GetSymbolFromCache(SymbolPfad)
        End If

        c.Rounded = ctl.Rounded
        c.ArrayItem = ctl.BildOffset_Array
        c.FieldgroupableBlocked = CBool(ctl.FieldGroupableBlocked)
        If c.Transparent Then hasTransparentControls = True

        If Not Protokollfeld Then
            c.Aktualisieren()
            Me.Controls.Add(c)
        End If
        Return c
    End Function

    ''' <summary>
    ''' Builds a table from a field definition. Rows, columns and texts come from scripts
    ''' (TabInit, TabWriteCel, TABImport), so the table stays hidden until it is initialised. The
    ''' selected row goes to the address, on each selection with EinFeld set, otherwise on a double
    ''' click. Farbwahl 0 to 7 are the background and text colours of the scrollable cells, the
    ''' fixed cells, the border and the selection.
    ''' </summary>
    Public Function TabelleHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Dim t As New CTabelle
        Dim farbe As Integer

        t.InfoText = ctl.TextPara(5) * 256 + ctl.TextPara(4)
        t.LayerNR = ctl.LayerNR
        t.Effects = ctl.Effect
        t.Feldnummer = ctl.FeldNum
        t.Feldname = ctl.FeldNam.Trim
        t.Location = New System.Drawing.Point(CInt(ctl.Position1), CInt(ctl.Position2))
        t.Size = New System.Drawing.Size(CInt(ctl.Position3), CInt(ctl.Position4))
        t.Passwort = ctl.Passwort

        Dim _PVADResse As New PVADR
        _PVADResse.GR = ctl.Adresse1
        _PVADResse.PV = ctl.Adresse2
        _PVADResse.Offset = ctl.Adresse3
        _PVADResse.BitAnzahl = ctl.Adresse4
        _PVADResse.ArrayIndex = ctl.BildOffset_Array
        t.PVADResse = _PVADResse
        t.SingleClickPV = (ctl.EinFeld <> 0)
        t.Eingabefeld = True

        farbe = ctl.Farbwahl(0)
        t.HGFarbeVerschiebbar = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(1)
        t.VGFarbeVerschiebbar = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(2)
        t.HGFarbeFest = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(3)
        t.VGFarbeFest = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(4)
        t.HGFarbeRand = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(5)
        t.VGFarbeRand = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(6)
        t.HGFarbeMarkierung = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))
        farbe = ctl.Farbwahl(7)
        t.VGFarbeMarkierung = Color.FromArgb(Red(farbe), Green(farbe), Blue(farbe))

        t.Rounded = ctl.Rounded
        t.FieldgroupableBlocked = True
        ' The refresh shows the table once a script has initialised it.
        t.Visible = False

        If Not Protokollfeld Then
            Me.Controls.Add(t)
            AddHandler t.OnVisible, AddressOf OnTabVisible
            AddHandler t.AuswahllisteMouseDown, AddressOf OnAuswahllisteMouseDown
        End If
        Return t
    End Function

End Class
