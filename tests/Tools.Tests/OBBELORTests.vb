Imports System.IO

''' <summary>
''' OBBELOR wandelt "Quelle;Ziel;Tabelle;Trenner" von CSV nach XLSX und zurück.
''' </summary>
Public Class OBBELORTests

    <Fact>
    Public Sub CSV_NachXLSX_UndZurueck()
        Dim Ordner As String = Programm.NeuerOrdner()
        Dim Csv As String = Path.Combine(Ordner, "in.csv")
        Dim Xlsx As String = Path.Combine(Ordner, "out.xlsx")
        Dim Zurueck As String = Path.Combine(Ordner, "back.csv")
        File.WriteAllText(Csv, "Name;Wert;Einheit" & vbCrLf & "Temp1;21.5;C" & vbCrLf & "Druck;3;bar" & vbCrLf)
        Dim Ausgabe As String = Nothing

        Programm.Starten("OBBELOR.exe", Csv & ";" & Xlsx & ";Daten", Ausgabe)
        Assert.True(File.Exists(Xlsx))
        Programm.Starten("OBBELOR.exe", Xlsx & ";" & Zurueck & ";Daten;,", Ausgabe)

        ' ReadCSV gives every line a CRLF, so the workbook ends with one empty row.
        Assert.Equal("Name,Wert,Einheit" & vbCrLf & "Temp1,21.5,C" & vbCrLf & "Druck,3,bar" & vbCrLf & ",,", File.ReadAllText(Zurueck, System.Text.Encoding.Unicode))
    End Sub

End Class
