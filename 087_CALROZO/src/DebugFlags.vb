''' <summary>
''' Art einer Debugmeldung (DebugMeldung DTyp); 2 = Ereignisse der Server und Verbindungen.
''' </summary>
Public Enum DebugFlags
    DebugEvents = 2
End Enum
