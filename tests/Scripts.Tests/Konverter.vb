''' <summary>
''' Ruft den Skript-Konverter so auf, wie ValvoTra's Main es tut, und gibt Rückgabewert und
''' Fehlertext auf der Konsole aus statt in einer MsgBox. Der Konverter sucht ScriptingInterfaces.dll
''' im Startordner des Prozesses, darum läuft dies als eigener Prozess aus diesem Ordner.
''' </summary>
Module Konverter

    Sub Main(ByVal args() As String)
        Dim fehlertext As String = ""
        Dim ret As Integer = New ValvoTra.Script_Converter().SkriptKonvertieren(args(0), args(0) & ".tmp", fehlertext, False, False)
        Console.WriteLine(ret)
        Console.WriteLine(fehlertext)
    End Sub

End Module
