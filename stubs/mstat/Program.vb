' Stand-in for mstat.exe, the outside alarm-statistics program that the runtime's Meldestatistik
' field starts (087 frmRuntime.Aktualisieren.vb OnMeldestatistik: "<path>" /DOTNET /P=<project file> /S=1); the
' program itself is not to be had. It reads the project's alarm archive, the day files *.MEL in the
' alarm folder of the project file (bytes 1639-1698; an empty or relative folder lies in the project
' folder, as the runtime takes it), counts each alarm's arrivals and their time with the runtime's own
' CALROZO.MeldeStatistik and shows the table in a window. It writes the same table to mstat.txt
' beside itself. Signed archive lines (alarm log option 2) are left out.
Imports System.IO
Imports System.Text

Module Program

    Sub Main(ByVal args As String())
        Dim zeile As String = String.Join(" ", args)
        Dim projektDatei As String = ""
        Dim i As Integer = zeile.IndexOf("/P=", StringComparison.OrdinalIgnoreCase)
        If i >= 0 Then
            projektDatei = zeile.Substring(i + 3)
            Dim ende As Integer = projektDatei.IndexOf(" /")
            If ende >= 0 Then projektDatei = projektDatei.Substring(0, ende)
            projektDatei = projektDatei.Trim(""""c, " "c)
        End If

        Dim statistik As New CALROZO.MeldeStatistik
        If File.Exists(projektDatei) Then
            Dim daten() As Byte = File.ReadAllBytes(projektDatei)
            Dim ordner As String = Encoding.Default.GetString(daten, 1639, 60).Trim()
            Dim projektOrdner As String = Path.Combine(Path.GetDirectoryName(projektDatei), Path.GetFileNameWithoutExtension(projektDatei))
            ordner = Path.Combine(projektOrdner, ordner)
            If Directory.Exists(ordner) Then
                For Each datei As String In Directory.GetFiles(ordner, "*.MEL")
                    ' Zeilen "dd_MM_yy, HH:mm:ss, hh, -N,  0001, Text" (UTF-16)
                    For Each z As String In File.ReadAllLines(datei, Encoding.Unicode)
                        Dim teile() As String = z.Split(New Char() {","c}, 6)
                        Dim zeit As Date
                        If teile.Length < 6 OrElse Not Date.TryParseExact(teile(0).Trim & " " & teile(1).Trim, "dd_MM_yy HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, zeit) Then Continue For
                        statistik.Add(CInt(Val(teile(4))), teile(5).Trim, teile(3).Trim, zeit.AddMilliseconds(10 * Val(teile(2))))
                    Next
                Next
            End If
        End If
        statistik.Sort()

        Dim liste As New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True}
        For Each spalte As String In New String() {"Nr", "Meldung", "Anzahl", "Gesamtdauer"}
            liste.Columns.Add(spalte, If(spalte = "Meldung", 300, 100))
        Next
        Dim bericht As New StringBuilder
        For Each m As CALROZO.MeldeStatistik.MeldeInfo In statistik.Meldungen
            Dim felder() As String = {m.Nr.ToString("0000"), m.Text, m.Anzahl.ToString, m.GesamtZeit.ToString("hh\:mm\:ss")}
            liste.Items.Add(New ListViewItem(felder))
            bericht.AppendLine(String.Join(";", felder))
        Next
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mstat.txt"), bericht.ToString)

        Dim fenster As New Form With {.Text = "Meldestatistik " & Path.GetFileNameWithoutExtension(projektDatei), .Size = New Size(640, 400), .StartPosition = FormStartPosition.CenterScreen}
        Dim schliessen As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
        AddHandler schliessen.Click, Sub() fenster.Close()
        fenster.Controls.Add(liste)
        fenster.Controls.Add(schliessen)
        Application.Run(fenster)
    End Sub

End Module
