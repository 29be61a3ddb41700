Imports System.IO
Imports System.Reflection
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Bild 25 des Beispielprojekts hat der Editor angelegt (Bild -> Neu, je ein Feld jedes Typs aus
''' Feld -> Neu, GR 4 PV 25 ...; Editor.Tests BildFeldTests): die Laufzeit zeigt jedes Feld seines
''' FELDB025 mit seinem Typ, seiner Lage und seiner PV.
''' </summary>
Public Class BildFeldTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel""\Offline"

    ' Das Steuerelement der Laufzeit je Feldtyp (BildErstellen); Beschriftungen (30) zeichnet das
    ' Bild selbst, ProFormat (20) und Bildformat (23) sind keine Steuerelemente.
    Private Shared ReadOnly Klassen As New Dictionary(Of Integer, String) From {
        {0, "CFormFarbschalter"}, {1, "CSchalter"}, {2, "cBitschalter"}, {3, "CDezimal"}, {4, "CAnalogbalken"},
        {5, "CMeldetext"}, {6, "CMenü"}, {7, "CAufruf"}, {8, "CAppEnde"}, {9, "CAufruf"}, {10, "CRezeptSchalter"},
        {11, "CRezeptSchalter"}, {12, "CRezeptSchalter"}, {13, "CZeit"}, {14, "CDatum"}, {16, "CASCIIZeichenkette"},
        {17, "CLinienAnimation"}, {19, "CTaster"}, {21, "CLinienDiagramm"}, {22, "CSymbolAnimation"},
        {24, "cTastenTransfer"}, {25, "CAufruf"}, {26, "cProtokollBlock"}, {27, "CKreisZeiger"}, {28, "CAufruf"},
        {29, "CTabelle"}, {31, "CMenüSchalter"}, {33, "CMediaFeld"}, {34, "DBReportPro"}, {35, "Skala"},
        {36, "DBDataProvider"}, {37, "Systemfeld"}, {38, "LogView"}, {39, "CChart"}, {40, "CTimeLine"}}

    ''' <summary>Menüknopf 25 auf Bild 1 (Aufruf "24") baut Bild 25.</summary>
    Private Shared Sub Bild25()
        Dim knopf As CMenü = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CMenü).First(Function(c) c.Feldnummer = 25))
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(knopf, New Object() {EventArgs.Empty})))
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 25, 20), "Bild 25 wurde nicht gebaut")
    End Sub

    <Fact>
    Public Sub Bild25_vom_Editor_zeigt_jedes_Feld_mit_Typ_Lage_und_PV()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild25()

            Dim b As Byte() = File.ReadAllBytes(Path.Combine(ordner, "Beispiel", "FELDB025"))
            Dim felder As Dictionary(Of Integer, CSteuerelement) = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).ToDictionary(Function(c) c.Feldnummer))
            Dim typen As New List(Of Integer)
            For i As Integer = 0 To b.Length \ 316 - 1
                Dim nummer As Integer = BitConverter.ToInt16(b, i * 316), typ As Integer = BitConverter.ToInt16(b, i * 316 + 32)
                typen.Add(typ)
                If Not Klassen.ContainsKey(typ) Then Continue For
                Assert.True(felder.ContainsKey(nummer), "Feld " & nummer & " (Typ " & typ & ") fehlt")
                Dim c As CSteuerelement = felder(nummer)
                Assert.Equal(Klassen(typ), c.GetType.Name)
                ' Formfarbschalter und Protokollblock haben keine eigene Lage (Füllfläche, Protokoll).
                If typ <> 0 AndAlso typ <> 26 Then Assert.Equal(New Drawing.Point(BitConverter.ToInt16(b, i * 316 + 34), BitConverter.ToInt16(b, i * 316 + 36)), c.Location)
                ' Liniendiagramm und Linienanimation führen ihre Adressen in eigenen Listen.
                If b(i * 316 + 42) = 4 AndAlso typ <> 17 AndAlso typ <> 21 Then Assert.Equal(New Integer() {4, b(i * 316 + 43)}, New Integer() {c.PVADResse.GR, c.PVADResse.PV})
            Next
            Assert.Equal(38, typen.Count)
            Assert.Equal(35, typen.Where(Function(t) Klassen.ContainsKey(t)).Count)
        End Sub)
    End Sub

    ''' <summary>
    ''' Ein Bildwechsel mit Offsets (Systemfeld, Meldeliste: GR, PV, Array) gibt dem neuen Bild den
    ''' PV- und den Array-Offset.
    ''' </summary>
    <Fact>
    Public Sub Bildwechsel_mitOffsets_setztPVundArrayOffset()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.Equal({5, 3}, ImFenster(Function()
                                               ModGlobal.fr.BildWechselVorbereiten(2, False, 0, 5, 3)
                                               Return {ModGlobal.glb_BildOffset_PV, ModGlobal.glb_BildOffset_Array}
                                           End Function))
            Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 2, 20), "Bild 2 wurde nicht gebaut")
        End Sub)
    End Sub

    ''' <summary>
    ''' Abbau von Bild 25 (ClearMem vor dem nächsten Bild): Skala und Linienschreiber halten den
    ''' Hintergrund des Bildes; das Fenster zeichnet danach weiter mit ihm (der Linienschreiber lässt
    ''' beim Abbau, solange er lädt, die Nachrichten und damit das Zeichnen laufen).
    ''' </summary>
    <Fact>
    Public Sub Bild25_Abbau_laesst_dem_Fenster_seinen_Hintergrund()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild25()
            ImFenster(Function()
                          Dim fr As frmRuntime = ModGlobal.fr
                          fr.ClearMem()
                          Using b As New Drawing.Bitmap(fr.Width, fr.Height)
                              fr.DrawToBitmap(b, New Drawing.Rectangle(0, 0, fr.Width, fr.Height))
                          End Using
                          Return True
                      End Function)
        End Sub)
    End Sub

End Class
