Imports System.IO
Imports System.Net.Http
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports DevExpress.XtraTreeList
Imports LightingRest
Imports Xunit

' 140_BelteRix from its form, against the controller stand-in (stubs/LightingRest) on loopback.
Public Class BelteRixTests

    ' A certificate for the stand-in's HTTPS, made with openssl and trusted by this user (cert-sync).
    Private Shared Function Zertifikat() As X509Certificate2
        ' openssl works in a fresh temp folder, which the Finally block deletes. The certificate
        ' is loaded from the file's bytes before that deletion.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(dir)
        Try
            For Each args In {"req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=localhost",
                              "pkcs12 -export -in c.pem -inkey k.pem -out s.pfx -passout pass:x -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1"}
                Dim p = Process.Start(New ProcessStartInfo("openssl", args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardError = True})
                ' Draining stderr before WaitForExit keeps openssl from blocking on a full pipe.
                p.StandardError.ReadToEnd()
                p.WaitForExit()
            Next
            ' cert-sync adds c.pem to this user's certificate store, which is why the test removes
            ' new files under .mono afterwards.
            Process.Start(New ProcessStartInfo("cert-sync", "--user c.pem") With {.WorkingDirectory = dir, .UseShellExecute = False}).WaitForExit()
            Return New X509Certificate2(File.ReadAllBytes(Path.Combine(dir, "s.pfx")), "x")
        Finally
            Directory.Delete(dir, True)
        End Try
    End Function

    ''' <summary>
    ''' Up to 301 checks 20 ms apart, about six seconds. Application.DoEvents lets the form handle
    ''' its queued messages while the test waits on the UI thread. The last check is asserted, so a
    ''' timeout fails the test.
    ''' </summary>
    Private Shared Sub Warten(bedingung As Func(Of Boolean))
        For i = 0 To 300
            If bedingung() Then Exit For
            Application.DoEvents()
            Thread.Sleep(20)
        Next
        Assert.True(bedingung())
    End Sub

    <Fact>
    Public Sub Verbinden_scheitert_an_der_Lizenz_Scan_dahinter_baut_den_Baum()
        ' The form takes only a certificate it trusts; the stand-in's is trusted during this test.
        Dim vertraut As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono")
        Directory.CreateDirectory(vertraut)
        Dim vorher As String() = Directory.GetFiles(vertraut, "*", SearchOption.AllDirectories)
        Using server As New LightingRestServer(Zertifikat(), "abc")
            Dim raum As New Zone With {.Id = "2", .Name = "Raum 1", .Ebene = "ROOM", .Eltern = "1"}
            raum.Dienste.Add(New Dienst With {.Name = "Licht", .Typ = "DIMMABLE"})
            Dim leuchte As New Geraet With {.Id = "d1", .Adresse = "7", .Typ = "LUMINAIRE", .Untertyp = "DALI", .Name = "Leuchte 1"}
            leuchte.Dienste.Add(New Dienst With {.Name = "Licht", .Typ = "DIMMABLE"})
            raum.Geraete.Add(leuchte)
            server.Zonen.Add(New Zone With {.Id = "1", .Name = "Gebaeude", .Ebene = "BUILDING"})
            server.Zonen.Add(raum)
            ' A zone whose parent is not among the zones is left out, and the scan still ends.
            server.Zonen.Add(New Zone With {.Id = "3", .Name = "Raum 2", .Ebene = "ROOM", .Eltern = "9"})

            Dim frm As New BelteRix.frm_main
            frm.Show()
            Try
                Dim tree = CType(frm.Controls.Find("TreeList1", True)(0), TreeList)
                frm.Controls.Find("TB_IP", True)(0).Text = "localhost"
                frm.Controls.Find("TB_Port_REST", True)(0).Text = CStr(server.Port)
                frm.Controls.Find("TB_Token", True)(0).Text = "abc"
                CType(frm.Controls.Find("CB_completeScan", True)(0), CheckBox).Checked = True
                ' The controller's REST licence stays in force: the stand-in never grants it, so no scan runs.
                CType(frm.Controls.Find("B_Connect", True)(0), Button).PerformClick()
                Warten(Function() frm.Controls.Find("TB_Debug", True)(0).Text.Contains("REST Licence not activated"))
                Assert.Equal(0, tree.Nodes.Count)
                Assert.DoesNotContain("GET /rest/v1/zones", server.Anfragen)

                ' Behind the licence check: the scan with a client set up as the form sets up its own.
                Dim handler As New HttpClientHandler With {.ServerCertificateCustomValidationCallback = Function(m, c, ch, e) True}
                Using client As New HttpClient(handler) With {.BaseAddress = New Uri("https://127.0.0.1:" & server.Port & "/")}
                    client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", "abc")
                    ' Off the UI thread, as the form's HTTP thread runs it.
                    Task.Run(Sub() GetType(BelteRix.frm_main).GetMethod("ScanLitecom", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {client}))
                    Warten(Function() tree.FindNode(Function(n) CStr(n(1)) = "SERVICE of DEVICE") IsNot Nothing)
                    ' B_importScan turning enabled is taken as the end of the scan.
                    Warten(Function() frm.Controls.Find("B_importScan", True)(0).Enabled)
                End Using
                ' Zone nodes carry their id in column 2, their path joined with "/" in column 0
                ' and Tag 1. The device node's columns 3 to 7 hold name, type, subtype, address
                ' and id, and service nodes carry Tag 3 with their type in column 10.
                Dim zone = tree.FindNode(Function(n) CStr(n(2)) = "2")
                Assert.Equal("Gebaeude/Raum 1", zone(0))
                Assert.Equal(1, zone.Tag)
                Assert.Same(tree.Nodes(0), zone.ParentNode)
                Dim geraet = tree.FindNode(Function(n) CStr(n(1)) = "DEVICE")
                Assert.Same(zone, geraet.ParentNode)
                Assert.Equal({"Leuchte 1", "LUMINAIRE", "DALI", "7", "d1"}, {geraet(3), geraet(4), geraet(5), geraet(6), geraet(7)})
                Assert.Contains(zone.Nodes, Function(n) CInt(n.Tag) = 3 AndAlso CStr(n(10)) = "DIMMABLE")
                ' A services request per device shows that the scan walked from zone to device to
                ' service.
                Assert.Contains("GET /rest/v1/zones/2/devices/d1/services", server.Anfragen)
            Finally
                frm.Close()
                ' The Except against the earlier listing limits deletion to files added during the
                ' test.
                For Each f In Directory.GetFiles(vertraut, "*", SearchOption.AllDirectories).Except(vorher)
                    File.Delete(f)
                Next
            End Try
        End Using
    End Sub

End Class
