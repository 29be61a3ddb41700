''' <summary>
''' Ereignis Disconnected der WebSocketConnection; RaiseEvent Disconnected(Me, EventArgs).
''' </summary>
Public Delegate Sub WebSocketDisconnectedEventHandler(ByVal sender As WebSocketConnection, ByVal e As EventArgs)
