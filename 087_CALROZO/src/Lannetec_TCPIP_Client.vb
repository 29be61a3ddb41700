' Wraps one accepted TcpClient as a text connection. The constructor starts an asynchronous read.
' Each completed read in StreamEmpfang decodes the bytes with code page 1252, appends them to
' Empfangspuffer, raises TextErhalten and then arms the next read. Zero bytes or any read error
' raise Disconnected instead and end that chain. SendString writes asynchronously, and reads and
' writes lock on the same stream object.
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Eine Verbindung des Lannetec_TCPIP_Server (Textprotokoll). Empfangene Zeichen werden an
''' Empfangspuffer angehängt, danach kommt TextErhalten; der Server nimmt die Aufträge daraus.
''' </summary>
Public Class Lannetec_TCPIP_Client
#Region "Eigenschaften"

    Public Event Disconnected(ByVal Sender As Lannetec_TCPIP_Client)
    Public Event TextErhalten(ByRef Sender As Lannetec_TCPIP_Client)
    Private ClientID As Integer = 0
    ''' <summary>
    ''' Despite its name this is the receive buffer. Each read fills it from index 0, and
    ''' StreamEmpfang decodes it before the next BeginRead reuses it.
    ''' </summary>
    Private SendePuffer(1023) As Byte
    Private oTcpClient As TcpClient
    Public Empfangspuffer As String = String.Empty
    Public LastTimestamp As DateTime
    ' Protokollversion der Gegenstelle
    Public Version As Integer
    ' Lebenszeichen: Anzahl der Empfänge dieser Verbindung
    Public LZ As Integer
    ' Das Protokoll ist ANSI-Text (Codepage 1252, "§" = 167), wie der Treiber 127 ihn sendet
    Private Shared ReadOnly Zeichensatz As Encoding = Encoding.GetEncoding(1252)

#End Region

#Region "Konstruktoren"
    Public Sub New(ByVal client As TcpClient)
        Me.oTcpClient = client
        Me.LastTimestamp = Date.Now
        ' From here on StreamEmpfang runs on a thread-pool thread whenever data arrives, so the
        ' event handlers run off the UI thread.
        Me.oTcpClient.GetStream.BeginRead(SendePuffer, 0, 1024, AddressOf StreamEmpfang, Nothing)
    End Sub
#End Region

#Region "Public Methoden"
    Public Sub CloseConnection()
        Try
            If DebugTCP Then DebugMeldung("TCP connection " & Me.ID & "  closed", 2)
            Me.oTcpClient.Close()
            ' Setting Nothing makes IsAlive return False and stops StreamEmpfang from arming
            ' another read. A second call throws inside the Try and is ignored.
            Me.oTcpClient = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SendString(ByVal Text As String)
        'Beim Senden dürfen keine anderen threads lesen..
        Dim der_Tex() As Byte = Zeichensatz.GetBytes(Text)
        SyncLock (Me.oTcpClient.GetStream)
            ' No completion callback is passed, so the call returns before the bytes are sent.
            Me.oTcpClient.GetStream().BeginWrite(der_Tex, 0, der_Tex.Length, Nothing, Nothing)
        End SyncLock
    End Sub

    Public Property ID() As String
        Get
            Return Me.ClientID.ToString()
        End Get
        Set(ByVal Value As String)
            Me.ClientID = CInt(Value)
        End Set
    End Property

    Public ReadOnly Property IsAlive() As Boolean
        Get
            Try
                Return Me.oTcpClient IsNot Nothing AndAlso Me.oTcpClient.Client.Connected
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Dim Meldung As String = ""
            Try
                Meldung = Me.oTcpClient.Client.RemoteEndPoint.ToString()
                If InStr(1, Meldung, ":") > 1 Then Meldung = Left(Meldung, InStr(1, Meldung, ":") - 1)
            Catch ex As Exception
            End Try
            Return Meldung
        End Get
    End Property
#End Region

#Region "Private Methoden"
    Private Sub StreamEmpfang(ByVal Ar As IAsyncResult)
        ' Returns without EndRead and without raising any event, so no further read is armed for
        ' this connection.
        If Lannetec_TCPIP_Server.ServerStopped Then Exit Sub
        Try
            Dim readCount As Integer
            SyncLock Me.oTcpClient.GetStream
                readCount = Me.oTcpClient.GetStream.EndRead(Ar)
            End SyncLock
            ' 0 Zeichen: die Gegenstelle hat geschlossen
            If readCount < 1 Then
                RaiseEvent Disconnected(Me)
                Exit Sub
            End If
            Me.LastTimestamp = Date.Now
            Me.LZ += 1
            ' Code page 1252 maps one byte to one character, so a read never splits a character; 5
            ' bytes add 5 characters.
            Me.Empfangspuffer &= Zeichensatz.GetString(SendePuffer, 0, readCount)
            RaiseEvent TextErhalten(Me)

            'nächsten ReadCallback aufsetzen
            If Not BeendenFlag AndAlso Me.oTcpClient IsNot Nothing Then
                Me.oTcpClient.GetStream.BeginRead(SendePuffer, 0, 1024, AddressOf StreamEmpfang, Nothing)
            End If
        Catch ex As Exception
            RaiseEvent Disconnected(Me)
        End Try
    End Sub
#End Region

End Class
