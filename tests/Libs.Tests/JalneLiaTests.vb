Imports System.IO
Imports Xunit

' 001_JalneLia through the calls the editor makes (032 frmImportExportDialog, frmExportTexte, frmImportTexte).
Public Class JalneLiaTests

    Private Shared Function LeereVDF() As Global.JalneLia.Structs.PV_Struct(,)
        Dim vdf(255, 255) As Global.JalneLia.Structs.PV_Struct
        For g = 0 To 255
            For p = 0 To 255
                vdf(g, p).Initialize()
                vdf(g, p).GlobalName = ""
            Next
        Next
        Return vdf
    End Function

    Private Shared Function Kopfzeilen() As List(Of String)
        Dim headers As New List(Of String) From {"PV", "PV-Name (Globalname)", "Variablentyp", "Kanal", "Stationsnr", "Datenbereich", "Wort Offset", "Anzahl", "Modus", "Aktualisierungsintervall", "Vorgabe", ""}
        For b = 0 To 15
            headers.Add("Bit " & b)
        Next
        Return headers
    End Function

    <Fact>
    Public Sub VDF_Export_und_Import_mit_Verschiebung()
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xlsx")
        Dim vdf = LeereVDF()
        With vdf(3, 7)
            .GlobalName = "Pumpe" : .VariablenTyp = 2 : .Kopplung = 1 : .StationsNR = 4 : .DatenBereich = 12
            .Offset = 100 : .Anzahl = 2 : .Modus = 1 : .Intervall = 3 : .Vorgabe = -5 : .BitNamen(15) = "Stoerung"
        End With
        vdf(4, 255).GlobalName = "Licht"
        Dim namen(255) As String
        namen(3) = "Heizung"
        namen(4) = "Beleuchtung"
        Dim reserviert(255) As Byte
        reserviert(4) = 1
        Try
            Dim export As New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch)
            export.VDFCopy = vdf
            export.WriteData(datei, export.VDFCopy, 257, Kopfzeilen(), "Gr.", 3, 4, namen, reserviert)

            For Each versch In {False, True}
                Dim ziel As Integer = If(versch, 10, 3)
                Dim leseNamen(255) As String
                Dim leseRes(255) As Byte
                Dim import = New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch).ReadData(datei, "Gr.", 3, 4, LeereVDF(), leseNamen, leseRes, versch, 10)
                Assert.NotNull(import)
                With import(ziel, 7)
                    Assert.Equal("Pumpe", .GlobalName)
                    Assert.Equal({2, 1, 4, 12, 100, 2, 1, 3, -5}, {CInt(.VariablenTyp), .Kopplung, .StationsNR, .DatenBereich, .Offset, .Anzahl, .Modus, .Intervall, .Vorgabe})
                    Assert.Equal("Stoerung", .BitNamen(15))
                End With
                Assert.Equal("Licht", import(ziel + 1, 255).GlobalName)
                Assert.Equal("Heizung", leseNamen(ziel))
                Assert.Equal("Beleuchtung", leseNamen(ziel + 1))
                Assert.Equal(CByte(1), leseRes(ziel + 1))
            Next
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub Feldtexte_Export_und_Import()
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xlsx")
        Dim langArr(4) As List(Of String)
        For l = 0 To 4
            langArr(l) = New List(Of String) From {"Text " & l & "a", "", "Text " & l & "c"}
        Next
        Try
            Dim vie As New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch)
            vie.WriteFeldtexte(datei, langArr, New List(Of Integer) From {0, 2})
            Dim tab As DataTable = New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch).ImportFeldtexteDataTable(datei, langArr)
            Assert.NotNull(tab)
            ' Table row 0 is the language header; text n follows in row n, one column per exported language.
            Assert.Equal({"Text 0a", "Text 2a"}, {tab.Rows(1)(0), tab.Rows(1)(1)})
            Assert.Equal(" ", tab.Rows(2)(0))
            Assert.Equal({"Text 0c", "Text 2c"}, {tab.Rows(3)(0), tab.Rows(3)(1)})
        Finally
            File.Delete(datei)
        End Try
    End Sub

End Class
