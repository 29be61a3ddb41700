''' <summary>
''' Protokoll der Whitelist (cWhiteList.ReadClients): die Zeilen gehen an die Debugmeldungen.
''' </summary>
Public Class claMELCOconfig
    Public Shared Sub WriteLog(ByVal Text As String)
        DebugMeldung("WhiteList: " & Text, 2)
    End Sub
End Class
