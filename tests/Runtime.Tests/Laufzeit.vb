Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Jeder Laufzeittest läuft in einem eigenen Prozess dieses Programms, denn das Laufzeitsystem hält
''' seinen Zustand in Modulen und startet je Prozess einmal. Getrennt startet im Testprozess das
''' Programm mit der Befehlszeile des Laufzeitsystems auf einer Kopie des Beispielprojekts; dort ruft
''' Main den Test (LAUFZEIT_TEST) noch einmal, und Getrennt startet Main2 und führt den Testkörper aus.
''' </summary>
Public Module Laufzeit

    Private ReadOnly Basis As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>Im Kindprozess: führt den Test aus, dessen Namen LAUFZEIT_TEST trägt.</summary>
    Public Function Main() As Integer
        Dim name As String = Environment.GetEnvironmentVariable("LAUFZEIT_TEST")
        Dim klasse As Type = GetType(Laufzeit).Assembly.GetType(name.Substring(0, name.LastIndexOf("."c)))
        Try
            klasse.GetMethod(name.Substring(name.LastIndexOf("."c) + 1)).Invoke(Activator.CreateInstance(klasse), Nothing)
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString)
            Environment.Exit(1)
        End Try
        Environment.Exit(0)
        Return 0
    End Function

    ''' <summary>
    ''' Im Testprozess: kopiert das Beispielprojekt in einen neuen Ordner, startet dieses Programm mit
    ''' Befehlszeile ({0} = der Ordner mit Beispiel.prj) und wartet auf sein Ende. Im Kindprozess:
    ''' startet Main2, wartet auf das Startbild, führt Test mit dem Ordner aus und schließt das Fenster.
    ''' Mit Neustart startet danach ein zweiter Kindprozess auf demselben Ordner und führt Neustart aus.
    ''' Vorbereiten ändert im Testprozess die Kopie, bevor das Laufzeitsystem startet.
    ''' </summary>
    Public Sub Getrennt(ByVal Befehlszeile As String, ByVal Test As Action(Of String), Optional ByVal Sekunden As Integer = 240, Optional ByVal Neustart As Action(Of String) = Nothing, Optional ByVal Vorbereiten As Action(Of String) = Nothing)
        Dim ordner As String = Environment.GetEnvironmentVariable("LAUFZEIT_ORDNER")
        If Environment.GetEnvironmentVariable("LAUFZEIT_TEST") IsNot Nothing Then
            Dim lauf As New Thread(AddressOf ModGlobal.Main2)
            lauf.SetApartmentState(ApartmentState.STA)
            lauf.IsBackground = True
            lauf.Start()
            Assert.True(Warten(Function() ModGlobal.fr IsNot Nothing AndAlso ModGlobal.fr.IsHandleCreated AndAlso ModGlobal.fr.BildIndex = ModGlobal.Projekt.Startbild, 30), "Startbild wurde nicht gebaut")
            If Environment.GetEnvironmentVariable("LAUFZEIT_NEUSTART") Is Nothing Then Test(ordner) Else Neustart(ordner)
            If Not ModGlobal.fr.IsDisposed Then ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.Close()))
            Assert.True(lauf.Join(TimeSpan.FromSeconds(30)), "Main2 endet nicht")
            Return
        End If

        Dim aufrufer As MethodBase = New StackFrame(1).GetMethod()
        ' Ein zweiter Lauf auf einer neuen Kopie nur, wenn Mono im ersten in seinem nativen Code abstürzte, bevor der Test durchlief.
        For lauf As Integer = 1 To 2
            Dim abgestürzt As Boolean = False
            ordner = Path.Combine(Path.GetTempPath(), "calrozo_" & Guid.NewGuid.ToString("N"))
            Dim projekt As String = Path.Combine(Basis, "Projekt")
            For Each datei As String In Directory.GetFiles(projekt, "*", SearchOption.AllDirectories)
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(ordner, datei.Substring(projekt.Length + 1))))
                File.Copy(datei, Path.Combine(ordner, datei.Substring(projekt.Length + 1)))
            Next
            If Vorbereiten IsNot Nothing Then Vorbereiten(ordner)
            Dim psi As New ProcessStartInfo("mono", "--debug """ & GetType(Laufzeit).Assembly.Location & """ " & String.Format(Befehlszeile, ordner)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Basis}
            psi.EnvironmentVariables("LAUFZEIT_TEST") = aufrufer.DeclaringType.FullName & "." & aufrufer.Name
            psi.EnvironmentVariables("LAUFZEIT_ORDNER") = ordner
            Try
                For durchgang As Integer = 1 To If(Neustart Is Nothing, 1, 2)
                    If durchgang = 2 Then psi.EnvironmentVariables("LAUFZEIT_NEUSTART") = "1"
                    Using p As Process = Process.Start(psi)
                        Dim fehler As Task(Of String) = p.StandardError.ReadToEndAsync()
                        Dim ausgabe As Task(Of String) = p.StandardOutput.ReadToEndAsync()
                        Dim beendet As Boolean = p.WaitForExit(Sekunden * 1000)
                        If Not beendet Then p.Kill()
                        abgestürzt = lauf = 1 AndAlso (Not beendet OrElse p.ExitCode <> 0) AndAlso (ausgabe.Result & fehler.Result).Contains("Native Crash Reporting")
                        If abgestürzt Then Exit For
                        Assert.True(beendet, "Laufzeittest endet nicht: " & ausgabe.Result & fehler.Result)
                        Assert.True(p.ExitCode = 0, ausgabe.Result & fehler.Result)
                    End Using
                Next
            Finally
                Try
                    Directory.Delete(ordner, True)
                Catch
                End Try
            End Try
            If Not abgestürzt Then Return
        Next
    End Sub

    Public Function Warten(ByVal Bedingung As Func(Of Boolean), ByVal Sekunden As Integer) As Boolean
        Dim ende As Date = Date.Now.AddSeconds(Sekunden)
        While Date.Now < ende
            If Bedingung() Then Return True
            Thread.Sleep(100)
        End While
        Return Bedingung()
    End Function

    ''' <summary>Das Feld mit dieser Feldnummer im aktuellen Bild.</summary>
    Public Function Feld(Of T As Control)(ByVal Nummer As Integer) As T
        Return ImFenster(Function() ModGlobal.fr.Controls.OfType(Of T).First(Function(c) TypeOf c Is CSteuerelement AndAlso CType(CObj(c), CSteuerelement).Feldnummer = Nummer))
    End Function

    ''' <summary>Führt f im Fenster des Laufzeitsystems aus (Steuerelemente gehören seinem Thread).</summary>
    Public Function ImFenster(Of T)(ByVal f As Func(Of T)) As T
        Return CType(ModGlobal.fr.Invoke(f), T)
    End Function

End Module
