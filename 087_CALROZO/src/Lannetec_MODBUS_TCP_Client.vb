' Wraps one accepted TCP connection for a MODBUS server. The constructor starts an asynchronous
' read, and each completion in StreamEmpfang appends the received bytes to LeseBuffer, raises
' TextErhalten, then starts the next read, keeping a continuous receive loop. If the connection is
' lost or a read fails, it raises Disconnected instead of starting another read. Send and
' SendString write asynchronously under a lock on the network stream, the same object the receive
' path locks. LastTimestamp records when data last arrived.
Imports System.Net.Sockets
Imports System.Threading

Public Class Lannetec_MODBUS_TCP_Client

    Private ClientID As Integer = 0
    Private SendePuffer(1023) As Byte
    Public LeseBuffer(1023) As Byte
    Public AnzahlBuffer As Integer
    Public LastTimestamp As DateTime

    Private oTcpClient As System.Net.Sockets.TcpClient

    Public Sub New(ByVal client As System.Net.Sockets.TcpClient)
        Me.oTcpClient = client
        LastTimestamp = Date.Now
        ' Each read lands in SendePuffer first, and this first BeginRead starts the loop that
        ' StreamEmpfang keeps going.
        Me.oTcpClient.GetStream.BeginRead(Me.SendePuffer, 0, 1024, AddressOf Me.StreamEmpfang, Nothing)
    End Sub
    Public Sub CloseConnection()
        Try
            If DebugTCP Then DebugMeldung("MODBUS connection " & ID & "  closed", 2)
            oTcpClient.Close()
            oTcpClient = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Public Property ID() As String
        Get
            Return CStr(ClientID)
        End Get
        Set(ByVal Value As String)
            ' CInt throws on a non-numeric value.
            ClientID = CInt(Value)
        End Set
    End Property
    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Dim IP As String = ""
            Try
                IP = oTcpClient.Client.RemoteEndPoint.ToString
                ' Keeps only the text before the first colon, dropping the port from a host:port
                ' endpoint; if anything fails, the empty string is returned.
                If InStr(1, IP, ":") > 1 Then IP = Left(IP, InStr(1, IP, ":") - 1)
            Catch ex As Exception
            End Try
            Return IP
        End Get

    End Property

    Private Sub StreamEmpfang(ByVal Ar As System.IAsyncResult)
        ' Once the server flag is set, the callback returns without EndRead or a new read, so the
        ' loop ends.
        If c_MODBUS_TCP_Server.ServerStopped Then Return
        Dim Count As Integer, Punkt As Integer
        Try
            If Not oTcpClient.Client.Connected Then
                Try
                    oTcpClient.Client.Close()
                    oTcpClient = Nothing
                Catch ex As Exception
                End Try
                RaiseEvent Disconnected(Me)
                Exit Sub
            End If
            SyncLock oTcpClient.GetStream
                'Anzahl empfangene Zeichen
                Count = oTcpClient.GetStream.EndRead(Ar)
            End SyncLock

            ' A zero-byte read means the peer closed the connection.
            If Count < 1 Then RaiseEvent Disconnected(Me) : Exit Sub
            If Count > 0 Then
                LastTimestamp = System.DateTime.Now
                ' Text in Buffer dazukopieren
                For Punkt = 0 To Count - 1
                    ' Example: with AnzahlBuffer at 1020 and Count at 10, only four bytes are
                    ' copied, yet AnzahlBuffer becomes 1030.
                    If AnzahlBuffer + Punkt < LeseBuffer.Length Then LeseBuffer((AnzahlBuffer) + Punkt) = Me.SendePuffer(Punkt)
                Next
                AnzahlBuffer = AnzahlBuffer + Count

            End If
            ' Handlers are raised whenever the buffer is non-empty, so bytes they leave in it
            ' trigger TextErhalten again after later reads.
            If AnzahlBuffer > 0 Then
                'Ereignis auslösen für neue Daten
                RaiseEvent TextErhalten(Me)
            Else
                System.Threading.Thread.Sleep(1)
            End If

            SyncLock oTcpClient.GetStream
                'nächsten ReadCallback aufsetzen
                If Not BeendenFlag Then
                    System.Threading.Thread.Sleep(1)
                    System.Array.Clear(SendePuffer, 0, SendePuffer.Length)
                    Me.oTcpClient.GetStream.BeginRead(Me.SendePuffer, 0, 1024, AddressOf Me.StreamEmpfang, Nothing)
                End If
            End SyncLock
        Catch ex As Exception
            ' Any exception closes the client and raises Disconnected without starting another
            ' read.
            Try
                If oTcpClient IsNot Nothing Then oTcpClient.Close()
            Catch
            End Try
            RaiseEvent Disconnected(Me)
        End Try

    End Sub
    Public Sub Send(ByRef Text() As Byte)
        Dim s$
        SyncLock (oTcpClient.GetStream)
            If DebugTCP Then
                For i = 0 To Text.Length - 1
                    ' Each byte becomes two hex digits and a comma, so 10 gives "0A,".
                    s = s & Right("0" & Hex(Text(i)), 2) & ","
                Next
                DebugMeldung("MODBUS -> " & s, 2)
                s = Nothing
            End If
            oTcpClient.GetStream().BeginWrite(Text, 0, Text.Length, Nothing, Nothing)
        End SyncLock
    End Sub
    Public Sub SendString(ByVal Text As String)
        'Beim Senden dürfen keine anderen threads lesen.. 

        Dim der_Tex() As Byte
        ' Encoding.Default makes the bytes depend on the platform's default encoding.
        der_Tex = System.Text.Encoding.Default.GetBytes(Text)
        SyncLock (Me.oTcpClient.GetStream)
            Me.oTcpClient.GetStream().BeginWrite(der_Tex, 0, der_Tex.Length, Nothing, Nothing)
        End SyncLock
        der_Tex = Nothing

    End Sub
    Public Event Disconnected(ByRef Sender As Lannetec_MODBUS_TCP_Client)
    Public Event TextErhalten(ByRef Sender As Lannetec_MODBUS_TCP_Client)

End Class
