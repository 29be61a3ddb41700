' Exercises the JalneLia library through the same calls the editor makes. VDF groups are written
' to an XLSX file and read back, once in place and once shifted to another group number. An import
' that meets errors is run in a separate mono process, whose Main watches for the ErrorViewer
' window and reports through its exit code. Field texts in several languages are exported for a
' chosen subset of languages and imported again as a DataTable.
Imports System.IO
Imports Xunit

' 001_JalneLia through the calls the editor makes (032 frmImportExportDialog, frmExportTexte, frmImportTexte).
Public Class JalneLiaTests

    ''' <summary>
    ''' A blank 256 by 256 VDF, with Initialize called on each element and every GlobalName set to
    ''' "". It serves as the export source and as the import target.
    ''' </summary>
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

    ''' <summary>
    ''' Twelve fixed column headings, the last one empty, then Bit 0 to Bit 15, for 28 headings in
    ''' all.
    ''' </summary>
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
        ' PV 255, the last index, checks that the end of a group survives the round trip.
        vdf(4, 255).GlobalName = "Licht"
        Dim namen(255) As String
        namen(3) = "Heizung"
        namen(4) = "Beleuchtung"
        Dim reserviert(255) As Byte
        reserviert(4) = 1
        Try
            Dim export As New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch)
            export.VDFCopy = vdf
            ' Groups 3 to 4 go out with the sheet prefix "Gr.", their names and their reserved
            ' flags; group 4 is marked reserved.
            export.WriteData(datei, export.VDFCopy, 257, Kopfzeilen(), "Gr.", 3, 4, namen, reserviert)

            ' Without a shift, groups 3 and 4 come back as 3 and 4. With a shift to 10, group 3
            ' lands at 10 and group 4 at 11, so ziel + 1 always addresses the second group.
            For Each versch In {False, True}
                Dim ziel As Integer = If(versch, 10, 3)
                Dim leseNamen(255) As String
                Dim leseRes(255) As Byte
                Dim import = New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch).ReadData(datei, "Gr.", 3, 4, LeereVDF(), leseNamen, leseRes, versch, 10)
                Assert.NotNull(import)
                With import(ziel, 7)
                    Assert.Equal("Pumpe", .GlobalName)
                    ' Every numeric field, including the negative Vorgabe of -5, has to survive
                    ' the round trip.
                    Assert.Equal({2, 1, 4, 12, 100, 2, 1, 3, -5}, {CInt(.VariablenTyp), .Kopplung, .StationsNR, .DatenBereich, .Offset, .Anzahl, .Modus, .Intervall, .Vorgabe})
                    Assert.Equal("Stoerung", .BitNamen(15))
                End With
                Assert.Equal("Licht", import(ziel + 1, 255).GlobalName)
                Assert.Equal("Heizung", leseNamen(ziel))
                Assert.Equal("Beleuchtung", leseNamen(ziel + 1))
                ' The reserved flag moves with its group to the new number.
                Assert.Equal(CByte(1), leseRes(ziel + 1))
            Next
        Finally
            File.Delete(datei)
        End Try
    End Sub

    ' An import that meets errors logs them in Logs/ImportErrorLog.txt beside the program, lists them in ErrorViewer
    ' and then returns to its caller: a missing file, and a sheet whose name doesn't fit the group prefix. It runs in
    ' a program of its own (this assembly under mono): the library reads CALLAROSys/ and writes Logs/ beside the
    ' program, and the test host's program lies in the SDK.
    <Fact>
    Public Sub VDF_Import_mit_Fehlern_zeigt_den_ErrorViewer()
        ' Runs this test assembly as a program under mono, whose entry point is Main below.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Libs.Tests.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            ' Both streams are read asynchronously before waiting, so the child can't stall on a
            ' full pipe.
            Dim fehler = p.StandardError.ReadToEndAsync()
            Dim ausgabe = p.StandardOutput.ReadToEndAsync()
            ' After 120 seconds the child is killed. The second WaitForExit makes sure ExitCode is
            ' ready, and on failure the captured output becomes the assertion message.
            If Not p.WaitForExit(120000) Then p.Kill()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, ausgabe.Result & fehler.Result)
        End Using
    End Sub

    ''' <summary>
    ''' Entry point of the child process, on an STA thread for WinForms.
    ''' </summary>
    <STAThread>
    Public Shared Function Main() As Integer
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xlsx")
        Dim gesehen As New List(Of String)
        ' Every 100 ms the timer looks for an ErrorViewer with text in it, records its label and
        ' text, and closes it.
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     Dim text = f.Controls.Find("RichTextBox1", True)
                                     ' Find runs on every open form, but AndAlso reads text(0)
                                     ' only for an ErrorViewer.
                                     If TypeOf f Is Global.JalneLia.ErrorViewer AndAlso text(0).Text <> "" Then
                                         gesehen.Add(f.Controls.Find("Label1", True)(0).Text & vbLf & text(0).Text)
                                         f.Close()
                                         ' The loop stops right after the Close, since closing
                                         ' changes Application.OpenForms while it is being
                                         ' enumerated.
                                         Exit For
                                     End If
                                 Next
                             End Sub
        uhr.Start()
        Try
            Dim export As New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch)
            ' Exports group 3 from a blank VDF so the file has a sheet named "Gr.3".
            export.WriteData(datei, LeereVDF(), 257, Kopfzeilen(), "Gr.", 3, 3, New String(255) {}, New Byte(255) {})
            ' Two failing cases: a file that doesn't exist, and the real file read with the prefix
            ' "Gruppe", which makes "Gr.3" an invalid sheet name. Each must still return a table
            ' and write the error log.
            For Each fall In {({datei & ".fehlt", "Gr."}), ({datei, "Gruppe"})}
                Dim import = New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch).ReadData(fall(0), fall(1), 3, 3, LeereVDF(), New String(255) {}, New Byte(255) {}, False, 0)
                Assert.NotNull(import)
                Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Logs", "ImportErrorLog.txt")))
            Next
            ' Exactly one viewer per case, in the order the cases ran.
            Assert.Equal(2, gesehen.Count)
            Assert.StartsWith("Beim XLSX-Import sind Fehler aufgetreten." & vbLf, gesehen(0))
            Assert.Contains("Gruppe 3 wurde nicht eingefuegt", gesehen(0))
            Assert.Contains("Ungueltiger Tabellenname: Gr.3", gesehen(1))
            Assert.Contains("Gruppe 3 wurde nicht eingefuegt", gesehen(1))
            ' Exit code 0 means success. A failed assert throws, so it ends up in the Catch, which
            ' prints it and returns 1 for the parent test to report.
            Return 0
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return 1
        Finally
            uhr.Dispose()
            File.Delete(datei)
        End Try
    End Function

    <Fact>
    Public Sub Feldtexte_Export_und_Import()
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xlsx")
        ' Five languages, each with three texts; the empty middle text checks how a blank entry
        ' comes back.
        Dim langArr(4) As List(Of String)
        For l = 0 To 4
            langArr(l) = New List(Of String) From {"Text " & l & "a", "", "Text " & l & "c"}
        Next
        Try
            Dim vie As New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch)
            ' Only languages 0 and 2 are exported, so the imported table has two columns, with
            ' language 2 in column 1.
            vie.WriteFeldtexte(datei, langArr, New List(Of Integer) From {0, 2})
            Dim tab As DataTable = New Global.JalneLia.JalneLia(Global.JalneLia.JalneLia.Lang.Deutsch).ImportFeldtexteDataTable(datei, langArr)
            Assert.NotNull(tab)
            ' Table row 0 is the language header; text n follows in row n, one column per exported language.
            Assert.Equal({"Text 0a", "Text 2a"}, {tab.Rows(1)(0), tab.Rows(1)(1)})
            ' The empty text comes back as a single space.
            Assert.Equal(" ", tab.Rows(2)(0))
            Assert.Equal({"Text 0c", "Text 2c"}, {tab.Rows(3)(0), tab.Rows(3)(1)})
        Finally
            File.Delete(datei)
        End Try
    End Sub

End Class
