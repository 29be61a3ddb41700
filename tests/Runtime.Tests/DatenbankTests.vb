Imports System.Drawing
Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Datenbank des Beispielprojekts (Bilder 50 bis 54, GR 7 PV 150 bis 199, DBConnections.xml mit
''' MySQL auf localhost): Protokoll und Meldungen in die Datenbank, Kopplung 14, DB-Steuerung,
''' Linienschreiber, DB-Report, Chart, Trend und die DB-Fehlerliste.
''' </summary>
Public Class DatenbankTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Const Alle As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Feld(Of T As CSteuerelement)(ByVal Nummer As Integer) As T
        Return ImFenster(Function() ModGlobal.fr.Controls.OfType(Of T).First(Function(c) c.Feldnummer = Nummer))
    End Function

    ''' <summary>Klick auf ein Feld: sein eigenes OnClick, wie der Bediener es auslöst.</summary>
    Private Shared Sub Klicken(ByVal c As Control)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(Control).GetMethod("OnClick", Alle).Invoke(c, New Object() {EventArgs.Empty})))
    End Sub

    Private Shared Sub Bild(ByVal Nummer As Integer, ByVal Menü As Integer)
        Klicken(Feld(Of CMenü)(Menü))
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = Nummer, 20), "Bild " & Nummer & " wurde nicht gebaut")
    End Sub

    Private Shared Function Privat(ByVal Objekt As Object, ByVal Name As String) As Object
        Return Objekt.GetType.GetField(Name, Alle).GetValue(Objekt)
    End Function

    ''' <summary>Eine Abfrage in der Datenbank des Beispiels (calrozo_test).</summary>
    Private Shared Function Abfrage(ByVal Sql As String) As Object
        Using con As New MySqlConnection("Server=localhost;Database=calrozo_test;Uid=calrozo;Pwd=calrozo;SslMode=None;")
            con.Open()
            Using cmd As New MySqlCommand(Sql, con)
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    ''' <summary>Zeilen der Tabelle, die Bedingung erfüllen; 0, solange es die Tabelle nicht gibt.</summary>
    Private Shared Function Zeilen(ByVal Tabelle As String, ByVal Bedingung As String) As Integer
        Try
            Return CInt(Abfrage("SELECT COUNT(*) FROM " & Tabelle & " WHERE " & Bedingung))
        Catch ex As MySqlException
            Return 0
        End Try
    End Function

    <Fact>
    Public Sub Fehlerliste()
        Getrennt(Befehlszeile, Sub(ordner)
            ModGlobal.DebugSQL = True
            Dim falsch As New DBConnection("Falsch", DBMS.MySQL, "localhost", "calrozo", "falsch", "calrozo_test", "", "calrozo_messwerte", "SslMode=None;", "")
            falsch.FetchData()
            Assert.True(Warten(Function() ImFenster(Function() Application.OpenForms.OfType(Of frmDBErrorList).Any), 10), "keine Liste")
            Threading.Thread.Sleep(1000)
            Dim liste As frmDBErrorList = ImFenster(Function() Application.OpenForms.OfType(Of frmDBErrorList).First)
            Dim grid As DataGrid = liste.dgErrorList
            Console.WriteLine(ImFenster(Function() liste.Text & " rows " & grid.VisibleRowCount & " " & CType(grid.DataSource, ICollection).Count & " " & grid.TableStyles.Count & " " & grid.TableStyles(0).MappingName))
            Dim bmp As Bitmap = ImFenster(Function()
                                              Dim b As New Bitmap(liste.Width, liste.Height)
                                              liste.DrawToBitmap(b, New Rectangle(0, 0, liste.Width, liste.Height))
                                              Return b
                                          End Function)
            bmp.Save("/tmp/i19/el.png")
            Assert.True(False, "diag")
        End Sub)
    End Sub

    <Fact>
    Public Sub Protokoll_Linienschreiber()
        Abfrage("DROP TABLE IF EXISTS calrozo_messwerte")
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(50, 19)
            For Each wert As Short In New Short() {11, 25, 18}
                ModGlobal.VDF(7, 150).Wert = wert
                Klicken(Feld(Of cBitschalter)(10))
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso Zeilen("calrozo_messwerte", "Messwert1 = " & wert) = 1, 10), "keine Zeile: " & ModGlobal.VDF(6, 200).Wert)
            Next
            Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Threading.Thread.Sleep(3000)
            Dim bmp As Bitmap = ImFenster(Function()
                                              Dim b As New Bitmap(lw.Width, lw.Height)
                                              lw.DrawToBitmap(b, New Rectangle(0, 0, lw.Width, lw.Height))
                                              Return b
                                          End Function)
            bmp.Save("/tmp/i19/lw.png")
            Dim werte As Object = Privat(lw, "pr_values")
            Console.WriteLine("canvas " & Privat(lw, "pr_canvas").ToString & " headers " & String.Join(",", CType(Privat(lw, "pr_headers"), String()).Take(6)) & " disp " & String.Join(",", CType(Privat(lw, "pr_displayValues"), Integer())))
            For i As Integer = 0 To 5
                Console.WriteLine(i & ": " & CType(werte, Object())(i).GetType.GetProperty("Count").GetValue(CType(werte, Object())(i)).ToString)
            Next
            Console.WriteLine("min " & Privat(lw, "pr_minValue").ToString & " max " & Privat(lw, "pr_maxValue").ToString)
            Assert.True(False, "diag")
        End Sub)
    End Sub

End Class
