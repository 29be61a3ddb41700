' Stand-in für den Neustart des Geräts: ModAPIWrapper.ReBoot ruft ihn außerhalb von CE und Win32
' statt "shutdown -r now", das die Maschine des Laufzeitsystems neu starten würde. Er schreibt die
' Anforderung als Zeile in ReBoot.txt neben das Programm und tut sonst nichts.

Imports System.IO

Public Module GeraeteNeustart

    Public Sub Neustart()
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReBoot.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ReBoot" & Environment.NewLine)
    End Sub

End Module
