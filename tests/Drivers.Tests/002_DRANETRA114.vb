' 002_DRANETRA114 (EBM-Papst EC-Control, EXE driver DRANETRA_114.EXE): initKanäle starts the EXE through
' DRANETRA_Type_EXE; the driver queues a read job, asks the EC-Control stand-in (stubs/RestGeraete) and sends
' the fan's speed back through the callback map into the VDF.
Imports Xunit

Public Module ExeTreiber
    ''' <summary>
    ''' A project folder for the EXE drivers (they get it as "&lt;project path&gt; /NR=&lt;channel&gt;") with an empty
    ''' VDF.bin of eight groups, 3840 bytes each, as the drivers read it.
    ''' </summary>
    Public Sub Projektordner()
        m_ProjectFolder = IO.Path.Combine(IO.Path.GetTempPath(), "DRANETRA_Projekt") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(m_ProjectFolder)
        IO.File.WriteAllBytes(m_ProjectFolder & "VDF.bin", New Byte(8 * 3840 - 1) {})
    End Sub

    ''' <summary>
    ''' A certificate for "localhost" made with openssl in a fresh folder Home (c.pem, k.pem, s.pfx with password "x"),
    ''' put into Mono's user trust store under Home by cert-sync: a driver started with HOME = Home trusts it.
    ''' </summary>
    Public Sub Zertifikat(ByVal Home As String)
        If IO.Directory.Exists(Home) Then IO.Directory.Delete(Home, True)
        IO.Directory.CreateDirectory(Home)
        Starte("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=localhost", Home)
        Starte("openssl", "pkcs12 -export -in c.pem -inkey k.pem -out s.pfx -passout pass:x -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1", Home)
        Starte("cert-sync", "--user c.pem", Home)
    End Sub

    Private Sub Starte(ByVal Datei As String, ByVal Argumente As String, ByVal Home As String)
        Dim Info As New ProcessStartInfo(Datei, Argumente) With {.WorkingDirectory = Home, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Info.EnvironmentVariables("HOME") = Home
        Using p As Process = Process.Start(Info)
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Xunit.Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>The running processes of the EXE driver Datei (in out/CALROZO) for channel I, by their command lines.</summary>
    Public Function Treiberprozesse(ByVal Datei As String, ByVal I As Integer) As Integer
        Dim n As Integer
        For Each d As String In IO.Directory.GetDirectories("/proc")
            Try
                Dim c As String = IO.File.ReadAllText(d & "/cmdline").Replace(ChrW(0), " ")
                If c.Contains(Laufzeit.Ordner & Datei) AndAlso c.Contains("/NR=" & I & " ") Then n += 1
            Catch
            End Try
        Next
        Return n
    End Function

    ''' <summary>Channel I of type Typ as Laufzeit.Kanal gives it, its EXE driver started with HOME = Home.</summary>
    Public Sub KanalMitHome(ByVal I As Integer, ByVal Typ As Short, ByVal ServerName As String, ByVal TopicName As String, ByVal Home As String)
        Dim Alt As String = Environment.GetEnvironmentVariable("HOME")
        Environment.SetEnvironmentVariable("HOME", Home)
        Try
            Laufzeit.Kanal(I, Typ, ServerName, TopicName)
        Finally
            Environment.SetEnvironmentVariable("HOME", Alt)
        End Try
    End Sub
End Module

Public Class DRANETRA_114_Tests
    <Fact>
    Public Sub LiestLuefterUeberCallback()
        Dim g As New EcControlGeraet
        g.Drehzahl("1:3") = 1234
        ExeTreiber.Projektordner()
        Using d As New RestGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(10, 114, "127.0.0.1:" & d.Port)
            Laufzeit.Auftrag(10, 2, 6, 41, 3, 0, 1, "Luefter", 1)
            Assert.Equal(1234, Laufzeit.Warte(6, 41, 1234))
            Laufzeit.Beenden(10)
        End Using
    End Sub

    <Fact>
    Public Sub LiestLuefterInWortArray()
        Dim g As New EcControlGeraet
        g.Drehzahl("1:3") = 1234
        ExeTreiber.Projektordner()
        ' GR 6 PV 51 an array of four words (type 9), in the driver's VDF.bin and in the runtime's VDF and array table
        Dim v() As Byte = IO.File.ReadAllBytes(m_ProjectFolder & "VDF.bin")
        v(6 * 3840 + 51) = 9
        IO.File.WriteAllBytes(m_ProjectFolder & "VDF.bin", v)
        VDF(6, 51).VariablenTyp = 9
        ht_ARRAY("006051") = New ht_ARRAY_Content_Structure With {.GR = 6, .PV = 51, .Anzahl = 4, .INT_ARRAY = New Integer(3) {}}
        Using d As New RestGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(10, 114, "127.0.0.1:" & d.Port)
            Laufzeit.Auftrag(10, 2, 6, 51, 3, 0, 4, "Luefter", 1)
            Assert.True(TreiberC.Bis(Function() CType(ht_ARRAY("006051"), ht_ARRAY_Content_Structure).INT_ARRAY.SequenceEqual({1234, 1500, 1234, 0})))
            Laufzeit.Beenden(10)
        End Using
    End Sub

    <Fact>
    Public Sub NeustartBeendetDenAltenTreiber()
        Dim g As New EcControlGeraet
        g.Drehzahl("1:3") = 1234
        ExeTreiber.Projektordner()
        ' EndKanäle logs the unload under the current user: nobody logged on, as the user management starts.
        [Global].BenutzerVerwaltung.Akt_Benutzer = New CBenutzer("", "", -1)
        Using d As New RestGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(10, 114, "127.0.0.1:" & d.Port)
            For k As Integer = 1 To 3
                ' a channel restart as Cvkm makes it
                EndKanäle(10)
                initKanäle(10)
                Assert.Equal(1, ExeTreiber.Treiberprozesse("DRANETRA_114.EXE", 10))
            Next
            Laufzeit.Auftrag(10, 2, 6, 50, 3, 0, 1, "Luefter", 1)
            Assert.Equal(1234, Laufzeit.Warte(6, 50, 1234))
            Laufzeit.Beenden(10)
        End Using
    End Sub
End Class
