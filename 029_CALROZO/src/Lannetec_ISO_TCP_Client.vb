' Wraps a connected TcpClient so a caller can send raw bytes or newline-terminated UTF-8 text,
' read the remote IP address and close the connection. StreamEmpfang does not touch the stream and
' only raises TextErhalten.
Imports System.Net.Sockets
Imports System.Text
Public Class Lannetec_ISO_TCP_Client
    Public Event Disconnected(ByVal client As Lannetec_ISO_TCP_Client)
    Public Event TextErhalten(ByVal client As Lannetec_ISO_TCP_Client)

    Private ClientID As Integer
    Private SendePuffer As Byte()
    Public LeseBuffer() As Byte
    Public AnzahlBuffer As Integer
    Private oTcpClient As TcpClient
    Public LastTimestamp As DateTime
    Public Sub New(ByVal client As TcpClient)
        LastTimestamp = DateTime.Now

        Me.oTcpClient = client
    End Sub

    Public Sub CloseConnection()
        oTcpClient.GetStream.Close()
        oTcpClient.Close()
    End Sub

    Public Property ID As String
        Get
            Return CStr(ClientID)
        End Get
        Set(ByVal value As String)
            ' CInt throws on non-numeric text and rounds decimals to even, so "2.5" is stored as
            ' 2.
            ClientID = CInt(value)
        End Set
    End Property
    ReadOnly Property IPAdresseOnly As String
        Get
            ' Throws InvalidCastException if the remote endpoint is not an IPEndPoint.
            Return CType(oTcpClient.Client.RemoteEndPoint, System.Net.IPEndPoint).Address.ToString()
        End Get
    End Property
    Private Sub StreamEmpfang(ByVal Ar As IAsyncResult)
        RaiseEvent TextErhalten(Me)
    End Sub

    Public Sub Send(ByVal Text As Byte())
        oTcpClient.GetStream.Write(Text, 0, Text.Length)
    End Sub

    Public Sub SendString(ByVal Text As String)
        ' vbNewLine is CR LF, so "OK" goes out as 4 bytes.
        Send(UTF8Encoding.UTF8.GetBytes(Text & vbNewLine))
    End Sub
End Class
