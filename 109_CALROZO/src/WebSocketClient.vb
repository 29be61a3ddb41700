' Declares the client side of a WebSocket link, created from a location and an origin, with
' operations to connect, disconnect and send text, plus a session identifier, a logged-in flag and
' a Message event typed by ClientMessageHandler.
Imports System.Net.Sockets

Public Class WebSocketClient

    Public ReadOnly Property LoggedIn() As Boolean
        Get

        End Get
    End Property

    Public Property SessionID() As String
        Set(ByVal value As String)

        End Set
        Get

        End Get
    End Property

    Public Event Message As ClientMessageHandler

    Public Sub New(ByVal location As String, ByVal origin As String)

    End Sub

    Public Sub Connect()

    End Sub

    Public Sub Disconnect()

    End Sub

    Public Sub Send(ByVal s As String)

    End Sub

    Private Sub SetSocketOption(ByVal sock As Socket)

    End Sub

End Class
