' Converts one script file given on the command line. Main takes the source path from the first
' argument and fills the shared h_GlobalNames table with three fixed names. It then passes the
' file to ValvoTra.Script_Converter, whose output goes next to the source with a .tmp suffix. Main
' fills the table before it calls SkriptKonvertieren, and any error text that comes back is shown
' in a message box.
Imports System.IO

Module Module1

    Public glbProject As strucprojekt

    Structure strucprojekt
        Dim CALROZOVersion As Integer
    End Structure

    Enum CALROZO_Version
        CALROZO_DotNetCompactPlus = 4
        CALROZO_DotNetPro = 5
        CALROZO_DotNet_Light = 6
        CALROZO_DotNet_Server = 7
    End Enum

    'Globale Variablen

    Public Script_use_GlobalNames As Boolean = True
    Public glb_Script_GlobalNamen_Prefix As String = "##"
    Public glb_Script_GlobalNamen_Suffix As String = "##"
    ''' <summary>
    ''' Keys are the lowercased global name and values are h_GlobalNames_Entry records, so the same
    ''' name in any letter case maps to one key.
    ''' </summary>
    Public h_GlobalNames As New SortedList

    Structure h_GlobalNames_Entry
        Dim Name As String
        Dim GR As Integer
        Dim PV As Integer
        Dim Offset As Integer
        Dim Anzahl As Integer
        Dim Bitanzahl As Integer
        Dim VarTyp As Integer
    End Structure

    Public AppFilename As String = ""
    Public AppPath As String = ""

    Sub Main()

        ' The version is fixed to the server value 7 before anything else runs.
        glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNet_Server

        Dim cmd() As String

        cmd = System.Environment.GetCommandLineArgs()

        ' Element 0 holds the program's own path, so a path such as "C:\Tools\app.exe" gives
        ' AppFilename "app" and AppPath "C:\Tools\", with the backslash added so names can be
        ' appended directly.
        Dim tmp As String = cmd(0)
        AppFilename = Path.GetFileNameWithoutExtension(tmp)
        AppPath = Path.GetDirectoryName(tmp)
        If Not AppPath.EndsWith("\") Then
            AppPath += "\"
        End If

        Dim Quellfile As String = ""

        ' Without a source argument the program shows a prompt and End stops it at once.
        If cmd.Length > 1 Then
            Quellfile = cmd(1)
        Else
            MsgBox("Parameter Sourcefile ? ")
            End
        End If

        If Quellfile.Length > 0 Then
            If File.Exists(Quellfile) Then

                'Quell-Datei gefunden
                Dim tmpFN As String = ""

                tmpFN = Path.GetDirectoryName(Quellfile) + "\DOTNET\" + Path.GetFileNameWithoutExtension(Quellfile) + ""

                GenerateGlobalNameHastable(Nothing)

                Dim code As New ValvoTra.Script_Converter
                Dim fehlertext As String = ""
                Dim Fehlertexte_alle As String = ""
                Dim ret As Integer
                ' Output goes to the source path plus ".tmp", so "a.scr" becomes "a.scr.tmp", and
                ' the converter reports problems through fehlertext.
                ret = code.SkriptKonvertieren(Quellfile, Quellfile & ".tmp", fehlertext, False, False)

                If fehlertext.Trim.Length > 0 Then
                    Fehlertexte_alle += "->" & Path.GetFileNameWithoutExtension(Quellfile) & vbCrLf
                    ' Tab-separated messages become one message per line.
                    Fehlertexte_alle += Replace(fehlertext, vbTab, vbCrLf)
                    Fehlertexte_alle += vbCrLf
                    MsgBox(fehlertext)
                End If

                code = Nothing

            Else
                'Quell-Datei nicht gefunden
                MsgBox("Parameter Sourcefile ? " & vbCrLf & Quellfile)

            End If
        End If

        End
    End Sub

    Sub GenerateGlobalNameHastable(ByVal p As Object)

        Dim tmpname As String = ""

        tmpname = "PICTURE_NUMBER"
        Dim _New_Tabellenentry As h_GlobalNames_Entry
        ' The ContainsKey check keeps an existing entry on a repeat call, since Add throws on a
        ' duplicate key, and the Try block swallows any such failure.
        If Not h_GlobalNames.ContainsKey(tmpname.ToLower) Then
            _New_Tabellenentry.Name = tmpname
            ' The three names share group 999, use PV values 990, 989 and 988, and each is one
            ' 16-bit word at offset 0.
            _New_Tabellenentry.GR = 999
            _New_Tabellenentry.PV = 990
            _New_Tabellenentry.Offset = 0
            _New_Tabellenentry.Anzahl = 1
            _New_Tabellenentry.VarTyp = 3 ' MERKER_EA_PA_WORT
            _New_Tabellenentry.Bitanzahl = 16
            Try
                h_GlobalNames.Add(tmpname.ToLower, _New_Tabellenentry)
            Catch ex As Exception
            End Try
        End If

        tmpname = "FIELD_NUMBER"
        If Not h_GlobalNames.ContainsKey(tmpname.ToLower) Then
            _New_Tabellenentry.Name = tmpname
            _New_Tabellenentry.GR = 999
            _New_Tabellenentry.PV = 989
            _New_Tabellenentry.Offset = 0
            _New_Tabellenentry.Anzahl = 1
            _New_Tabellenentry.VarTyp = 3 ' MERKER_EA_PA_WORT
            _New_Tabellenentry.Bitanzahl = 16
            Try
                h_GlobalNames.Add(tmpname.ToLower, _New_Tabellenentry)
            Catch ex As Exception
            End Try
        End If

        tmpname = "SYSTEMCONTROLWORD"
        If Not h_GlobalNames.ContainsKey(tmpname.ToLower) Then
            _New_Tabellenentry.Name = tmpname
            _New_Tabellenentry.GR = 999
            _New_Tabellenentry.PV = 988
            _New_Tabellenentry.Offset = 0
            _New_Tabellenentry.Anzahl = 1
            _New_Tabellenentry.VarTyp = 3 ' MERKER_EA_PA_WORT
            _New_Tabellenentry.Bitanzahl = 16
            Try
                h_GlobalNames.Add(tmpname.ToLower, _New_Tabellenentry)
            Catch ex As Exception
            End Try
        End If

    End Sub
End Module
