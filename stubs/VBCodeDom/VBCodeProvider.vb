' Stand-in for the Visual Basic CodeDOM provider on Mono. Mono's own provider needs vbnc, which
' Debian lacks, and the provider of Microsoft.CodeDom.Providers.DotNetCompilerPlatform cannot start
' its compiler there (Mono's Executor takes the whole command line as the file name). This one
' starts that package's Roslyn vbc.exe from the roslyn folder beside the program itself.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Text.RegularExpressions

Public Class VBCodeProvider
    Inherits Microsoft.VisualBasic.VBCodeProvider

    Public Overrides Function CompileAssemblyFromSource(ByVal options As CompilerParameters, ByVal ParamArray sources() As String) As CompilerResults
        Dim Ergebnis As New CompilerResults(options.TempFiles)
        Dim Quelle As String = options.TempFiles.AddExtension("vb")
        File.WriteAllText(Quelle, String.Join(vbCrLf, sources))

        Dim Argumente As String = "/noconfig /nologo /utf8output " & options.CompilerOptions & " /out:""" & options.OutputAssembly & """"
        For Each Referenz As String In options.ReferencedAssemblies
            Argumente &= " /r:""" & Referenz & """"
        Next
        Argumente &= If(options.IncludeDebugInformation, " /debug+", " /debug-") & " """ & Quelle & """"

        Dim psi As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "roslyn", "vbc.exe"), Argumente)
        psi.UseShellExecute = False
        psi.CreateNoWindow = True
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Dim Zeile As String = p.StandardOutput.ReadLine()
            While Zeile IsNot Nothing
                Ergebnis.Output.Add(Zeile)
                ' file.vb(12) : error BC30451: text
                Dim m As Match = Regex.Match(Zeile, "^(.*)\((\d+)\) : (error|warning) (\w+): (.*)$")
                If m.Success Then
                    Dim Fehler As New CompilerError(m.Groups(1).Value, CInt(m.Groups(2).Value), 0, m.Groups(4).Value, m.Groups(5).Value)
                    Fehler.IsWarning = (m.Groups(3).Value = "warning")
                    Ergebnis.Errors.Add(Fehler)
                End If
                Zeile = p.StandardOutput.ReadLine()
            End While
            p.WaitForExit()
            Ergebnis.NativeCompilerReturnValue = p.ExitCode
        End Using
        If Ergebnis.NativeCompilerReturnValue = 0 Then Ergebnis.PathToAssembly = options.OutputAssembly
        Return Ergebnis
    End Function
End Class
