' Wraps the payloads handed to event handlers: an accepted TcpClient, a deserialized EVENT record,
' a FLEXML header with its reply, and a short error code. Each constructor only stores its
' arguments, so handlers receive the same object references the raiser passed in.
Imports System.Net.Sockets
Public Class NewConnectionEventArgs
    Inherits EventArgs
    Public mTcpClient As TcpClient
    Public Sub New(ByVal Client As TcpClient)
        mTcpClient = Client
    End Sub
End Class

Public Class NewFlexCEventMessageEventArgs
    Inherits EventArgs

    Public EventXML As EVENT_XML
    Public Sub New(ev As EVENT_XML)
        EventXML = ev
    End Sub
End Class

Public Class NewFlexXMLReplyEventArgs
    Inherits EventArgs

    Public XML_Data As FLEXMLREPLY
    Public XML_Header As FLEXML_Header
    Public Sub New(header As FLEXML_Header, rep As FLEXMLREPLY)
        XML_Data = rep
        XML_Header = header
    End Sub
End Class

Public Class NewFlexCErrorEventArgs
    Inherits EventArgs

    Public ErrorCode As Short
    Public Sub New(code As Short)
        ErrorCode = code
    End Sub
End Class
