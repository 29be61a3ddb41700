Imports System.IO

Partial Public Class frmRuntime

#Region "BildErstellen"
    ''' <summary>
    ''' Baut das Bild Bildindex auf: das alte Bild wird abgebaut (ClearMem), dann entsteht aus jedem
    ''' 316-Byte-Satz von FELDBnnn ein Feld mit den Zusatzdaten aus FELDEnnn (128 Bytes je Feld),
    ''' auf den Hintergrund BILD_nnn.png; zuletzt kommen Beschriftungen und die Eingabefeldliste.
    ''' Ohne FELDBnnn bleibt das alte Bild stehen.
    ''' </summary>
    Public Sub BildErstellen(ByVal Bildindex As Integer)
        Dim feldDatei As String = m_ProjectFolder & "FELDB" & Bildindex.ToString("D3")
        If Not File.Exists(feldDatei) Then Exit Sub
        Dim feldB() As Byte = File.ReadAllBytes(feldDatei)
        Dim zusatzDatei As String = m_ProjectFolder & "FELDE" & Bildindex.ToString("D3")
        Dim feldE() As Byte = If(File.Exists(zusatzDatei), File.ReadAllBytes(zusatzDatei), New Byte() {})

        Me.SuspendLayout()
        ClearMem()
        m_iBildIndex = Bildindex
        m_pixelBuf = ReadFloodFill()
        m_strLetzterHGBildPfad = ""
        ' Erst der Hintergrund: Felder zeichnen sich vor (PaintParent), Beschriftungen hinein.
        SetzeHintergrundbild(False)

        Dim ms As New MemoryStream(feldB)
        Dim linien As New ArrayList
        Dim animationen As New ArrayList
        For idx As Integer = 0 To feldB.Length \ 316 - 1
            Dim ctl As [Global].CControl = FeldDateiZuordnen(ms, Nothing, Zusatzdaten(feldE, idx))
            Select Case CInt(ctl.Feldtyp)
                Case FeldTypen.FormFarbschalter : FormFarbschalterHinzufügen(ctl)
                Case FeldTypen.Schalter : SchalterHinzufügen(ctl)
                Case FeldTypen.BitSchalter : BitSchalterHinzufügen(ctl)
                Case FeldTypen.Dezimal : DezimalfeldHinzufügen(ctl)
                Case FeldTypen.AnalogBalken : AnalogbalkenHinzufügen(ctl)
                Case FeldTypen.Meldetext : MeldetextHinzufügen(ctl)
                Case FeldTypen.Menü : MenüHinzufügen(ctl)
                Case FeldTypen.Aufruf : AufrufHinzufügen(ctl, AufrufFunktion.ProgrammAufruf)
                Case FeldTypen.ApplikationEnde : AppEndeHinzufügen(ctl)
                Case FeldTypen.TextReport : AufrufHinzufügen(ctl, AufrufFunktion.TextReport)
                Case FeldTypen.RezeptSpeichern, FeldTypen.RezeptLaden, FeldTypen.RezeptLöschen : RezeptSchalterHinzufügen(ctl)
                Case FeldTypen.Zeit : ZeitHinzufügen(ctl)
                Case FeldTypen.Datum : DatumHinzufügen(ctl)
                Case FeldTypen.ASCIIZeichenkette : ASCIIZeichenketteHinzufügen(ctl)
                Case FeldTypen.LinienAnimation : animationen.Add(ctl)
                Case FeldTypen.Taster : TasterHinzufügen(ctl)
                Case FeldTypen.ProFormat : ProFormatHinzufügen(ctl)
                Case FeldTypen.LinienDiagramm : linien.Add(ctl)
                Case FeldTypen.SymbolAnimation : SymbolAnimationHinzufügen(ctl)
                Case FeldTypen.Bildformat : BildFormatHinzufügen(ctl)
                Case FeldTypen.TastenTransfer : TastentransferHinzufügen(ctl)
                Case FeldTypen.DBReport : AufrufHinzufügen(ctl, AufrufFunktion.DBReport)
                Case FeldTypen.ProtokollBlock : ProtokollBlockHinzuFügen(ctl)
                Case FeldTypen.KreisZeiger : KreisZeigerHinzufügen(ctl)
                Case FeldTypen.Meldestatistik : AufrufHinzufügen(ctl, AufrufFunktion.Meldestatistik)
                Case FeldTypen.Tabelle : TabelleHinzufügen(ctl)
                Case FeldTypen.Bezeichnung
                    ' Beschriftungen mit Status werden Felder, die anderen zeichnet AdjustLabelLayerRefresh;
                    ' sie sind anfangs sichtbar, Ebene und Script schalten sie danach.
                    If ctl.Status4 > 0 Then
                        BezeichnungHinzufügenStatus(ctl)
                    Else
                        ctl.Visible = True
                        labelliste.Add(ctl)
                    End If
                Case FeldTypen.Menüschalter : MenüSchalterHinzufügen(ctl)
                Case FeldTypen.Mediafeld : MediafeldHinzufügen(ctl)
                Case FeldTypen.Linienschreiber : DBReportProHinzufügen(ctl)
                Case FeldTypen.Skala : SkalaHinzufügen(ctl)
                Case FeldTypen.DBSteuerung : DBDataProviderHinzufügen(ctl)
                Case FeldTypen.Systemfeld : SystemfeldHinzufügen(ctl)
                Case FeldTypen.ReportFeld : LogViewHinzufügen(ctl)
                Case FeldTypen.CHART : ChartHinzufügen(ctl)
                Case FeldTypen.Zeitleiste : TimeLineHinzufügen(ctl)
                Case FeldTypen.Container : ContainerHinzufügen(ctl)
            End Select
        Next
        If linien.Count > 0 Then LinienDiagrammeHinzufügen(linien)
        If animationen.Count > 0 Then LinienAnimationenHinzufügen(animationen)
        ' Die Ebenen wie im Haupttakt: AjustLayer zeigt die Felder (Tabellen und Bildformat nicht)
        ' und füllt die Farbschalter in das neue Hintergrundbild; das Abbrechen der Füllung beim
        ' Bildwechsel (Menüfeld_Click) endet mit dem neuen Bild.
        AbortFill = False
        AjustLayer(If(Projekt.LayerSteuerwort.BitAnzahl = 16, VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert, -1), False)

        AdjustLabelLayerRefresh(-1)
        AdjustTransparentBackgroundControls(-1)
        EingabeFeldListeAnlegen()
        Me.ResumeLayout()
        Me.Invalidate()
        BildErstellen_ende(Bildindex)
    End Sub

    ''' <summary>
    ''' Zusatzdaten eines Feldes aus seinem 128-Byte-Satz in FELDE (Byte 0 bleibt ungelesen), wie
    ''' GetProtokollbilder sie liest; fehlende Bytes bleiben 0.
    ''' </summary>
    Private Function Zusatzdaten(ByVal feldE() As Byte, ByVal idx As Integer) As ExtData
        Dim satz(127) As Byte
        Dim start As Integer = idx * 128
        If start < feldE.Length Then Array.Copy(feldE, start, satz, 0, Math.Min(128, feldE.Length - start))
        Dim ZT As ExtData
        ZT.LayerNR = satz(1)
        ZT.Rounded = If(glbNoCorners <> 0, CByte(0), satz(2))
        ZT.Effect = satz(3)
        ZT.statusGr = satz(4)
        ZT.statusPV = satz(5)
        ZT.statusOffset = satz(6)
        ZT.statusBitanzahl = BitConverter.ToInt16(satz, 7)
        ZT.Bildoffsetverwenden = BitConverter.ToInt16(satz, 9)
        ZT.BildOffset_GR = satz(11)
        ZT.BildOffset_PV = satz(12)
        ZT.BildOffset_Array = BitConverter.ToInt32(satz, 13)
        ZT.ContainerNR = BitConverter.ToInt16(satz, 17)
        Return ZT
    End Function

    ''' <summary>
    ''' Transparente Felder bekommen den Ausschnitt des Hintergrundbildes unter sich neu; Layerwert
    ''' -1 für alle, sonst nur die Felder dieser Ebene.
    ''' </summary>
    Public Sub AdjustTransparentBackgroundControls(ByVal Layerwert As Integer)
        If Not hasTransparentControls Then Exit Sub
        For Each c As Control In Me.Controls
            If Not TypeOf c Is CSteuerelement Then Continue For
            Dim s As CSteuerelement = CType(c, CSteuerelement)
            If Not s.Transparent Then Continue For
            If Layerwert <> -1 AndAlso s.LayerNR <> Layerwert Then Continue For
            s.Hintergrundbild = GetTransparentBackground4Control(c)
            s.Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' Bildformat-Feld: das Fenster bekommt Lage und Größe des Feldes; das Bild ist ein Teilbild
    ''' (Bildformat), ein Bild im Bild setzt sich an seine Lage.
    ''' </summary>
    Public Sub BildFormatÄndern(ByVal BildFormat As CBildFormat)
        If BildFormat.Width <= 0 OrElse BildFormat.Height <= 0 Then Exit Sub
        m_bBildFormat = True
        m_bBildFormatPoint = New Point(BildFormat.Left, BildFormat.Top)
        Me.Location = New Point(BildFormat.Left, BildFormat.Top)
        Me.Size = New Size(BildFormat.Width, BildFormat.Height)
    End Sub
#End Region

End Class
