''' <summary>
''' Ereignis ClientConnected des WebSocketServers; RaiseEvent ClientConnected(connection, EventArgs).
''' </summary>
Public Delegate Sub ClientConnectedEventHandler(ByVal sender As WebSocketConnection, ByVal e As EventArgs)
