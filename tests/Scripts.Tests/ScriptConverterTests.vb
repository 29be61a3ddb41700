' Checks that a converter turns a .sci script into a script assembly in the project's DotNet
' folder. Each test writes a script with a fixed header into a fresh temp folder and runs a built
' program on it under mono. It then either loads the resulting SCC assembly with a call-recording
' IVDF proxy, or checks the printed result code and whether the assembly file exists.
Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports ScriptingInterfaces.Lannetec

''' <summary>
''' Der Skript-Konverter 038 übersetzt ein Skript (.sci) in ein Skript-Assembly DotNet\Name.SCC.
''' </summary>
Public Class ScriptConverterTests

    ' Kopf wie ihn der Editor schreibt: Zeile 2-6 Timeout, Modus, Gruppe, PV, Offset; ab Zeile 17 das Skript.
    Private Shared Function SkriptSchreiben(ByVal Ordner As String, ByVal Name As String, ByVal Skript As String, Optional ByVal Werte As String = "1500,0,0,0,0") As String
        Dim Datei As String = Path.Combine(Ordner, Name & ".sci")
        Dim Kopf As String = "(c) Test" & vbCrLf & Werte.Replace(",", vbCrLf) & vbCrLf
        For i As Integer = 7 To 16
            Kopf &= "Reserved" & vbCrLf
        Next
        ' The script file is written as UTF-16 (Encoding.Unicode).
        File.WriteAllText(Datei, Kopf & Skript, System.Text.Encoding.Unicode)
        Return Datei
    End Function

    Private Shared Function Starten(ByVal Exe As String, ByVal Argument As String) As String
        ' Both the program path and the argument are quoted, so spaces stay inside one argument
        ' each.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Exe) & """ """ & Argument & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            ' Standard output is read to the end before WaitForExit, so a full pipe buffer cannot
            ' leave the child process blocked.
            Dim Ausgabe As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Ausgabe
        End Using
    End Function

    Private Shared Function NeuerProjektordner() As String
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The DotNet subfolder must exist because the tests look for the converted SCC file there.
        Directory.CreateDirectory(Path.Combine(Ordner, "DotNet"))
        Return Ordner
    End Function

    ''' <summary>Zeichnet die Aufrufe an IVDF auf; ReadInt liefert 41.</summary>
    Private Class VDFAufzeichnung
        Inherits RealProxy
        Public Aufrufe As New List(Of String)

        Public Sub New()
            MyBase.New(GetType(IVDF))
        End Sub

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim m As IMethodCallMessage = CType(msg, IMethodCallMessage)
            Aufrufe.Add(m.MethodName & "(" & String.Join(",", m.InArgs) & ")")
            ' ReadInt returns 41, and every other method returns Nothing with no out arguments.
            Return New ReturnMessage(If(m.MethodName = "ReadInt", CObj(41), Nothing), Nothing, 0, m.LogicalCallContext, m)
        End Function
    End Class

    ' sin1 am Zeilenende ist eine Variable, kein Aufruf von Sin; eine Zuweisung an einen
    ' Globalnamen mit .bl schreibt das untere Byte.
    <Fact>
    Public Sub Konvertieren_SchreibtSkriptAssembly()
        Dim Ordner As String = NeuerProjektordner()
        Dim Datei As String = SkriptSchreiben(Ordner, "Zaehler", "sin1 = vdf.ReadInt(1, 2)" & vbCrLf & "wert = sin1" & vbCrLf & "vdf.WriteInt 1, 3, wert + 1, 0" & vbCrLf & "##picture_number##.bl = wert" & vbCrLf)

        Starten("ValvoTra.exe", Datei)

        ' The test relies on the assembly exposing a type named CScript that implements IScript.
        Dim Skript As IScript = CType(Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(Ordner, "DotNet", "Zaehler.SCC")).GetType("CScript")), IScript)
        Assert.Equal(1500, Skript.Timeout)
        Dim vdf As New VDFAufzeichnung
        Skript.VDF = CType(vdf.GetTransparentProxy(), IVDF)
        Skript.ExecuteScript(4711, "")
        ' Traced through the script: ReadInt yields 41 into sin1, so wert becomes 41 and WriteInt
        ' sends 42. The .bl assignment then becomes one WriteBitB call carrying 41. The order and
        ' the number of calls must match exactly.
        Assert.Equal({"ReadInt(1,2)", "WriteInt(1,3,42,0)", "WriteBitB(999,990,0,8,41,0)"}, vdf.Aufrufe)
    End Sub

    <Fact>
    Public Sub NurWarnung_SchreibtSkriptAssembly()
        Dim Ordner As String = NeuerProjektordner()
        Dim Datei As String = SkriptSchreiben(Ordner, "Warnung", "Dim unbenutzt As Integer" & vbCrLf & "wert = vdf.ReadInt(1, 2)" & vbCrLf)

        ' The output is split on LF only, so Trim removes the CR left at the end of each line.
        Dim Ausgabe() As String = Starten("Scripts.Tests.exe", Datei).Split({vbLf}, StringSplitOptions.None)

        Assert.Equal("0", Ausgabe(0).Trim())
        Assert.True(File.Exists(Path.Combine(Ordner, "DotNet", "Warnung.SCC")))
    End Sub

    <Fact>
    Public Sub Syntaxfehler_MeldetZeileUndSchreibtNichts()
        Dim Ordner As String = NeuerProjektordner()
        Dim Datei As String = SkriptSchreiben(Ordner, "Fehler", "wert = vdf.ReadInt(1, 2)" & vbCrLf & "If wert > 1 Then" & vbCrLf & "vdf.WriteInt 1, 3, wert, 0" & vbCrLf)

        Dim Ausgabe() As String = Starten("Scripts.Tests.exe", Datei).Split({vbLf}, StringSplitOptions.None)

        Assert.Equal("-2", Ausgabe(0).Trim())
        Assert.StartsWith("Line 2: ", Ausgabe(1))
        Assert.False(File.Exists(Path.Combine(Ordner, "DotNet", "Fehler.SCC")))
    End Sub

End Class
