' Wraps one accepted TcpClient and turns its stream into events. The constructor starts an
' asynchronous read into SendePuffer, and each completion in StreamEmpfang appends the chunk to
' LeseBuffer, advances AnzahlBuffer, raises TextErhalten and then starts the next read, so the
' reads form a single chain. A TextErhalten handler is expected to parse LeseBuffer and set
' AnzahlBuffer back to 0; until it does, later chunks are appended after earlier ones.
' Disconnected is raised when the socket is found closed, a read returns no bytes or an
' IOException occurs, and Send and SendString write asynchronously under the same stream lock.
Imports System.Net.Sockets
Imports System.Text
Public Class Lannetec_ISO_TCP_Client
#Region "Eigenschaften"

    Public Event Disconnected(ByVal Sender As Lannetec_ISO_TCP_Client)
    Public Event TextErhalten(ByRef Sender As Lannetec_ISO_TCP_Client)
    Private ClientID As Integer = 0
    Private SendePuffer(1023) As Byte
    Public LeseBuffer(1023) As Byte
    ''' <summary>
    ''' Count of bytes received since a handler last reset it; it grows with every read even when
    ''' LeseBuffer is full, so it can exceed 1024.
    ''' </summary>
    Public AnzahlBuffer As Integer
    Private oTcpClient As TcpClient
    Public LastTimestamp As DateTime

#End Region

#Region "Konstruktoren"
    Public Sub New(ByVal client As TcpClient)
        Me.oTcpClient = client
        Me.LastTimestamp = Date.Now
        Me.oTcpClient.GetStream.BeginRead(SendePuffer, 0, 1024, AddressOf StreamEmpfang, Nothing)

    End Sub

#End Region

#Region "Public Methoden"
    Public Sub CloseConnection()
        If DebugTCP Then DebugMeldung("ISO connection " & Me.ID.ToString & "  closed", 2)
        Me.oTcpClient.Close()
        Me.oTcpClient = Nothing
    End Sub
#End Region

#Region "Private Methoden"

    Public Property ID() As String
        Get
            Return Me.ClientID.ToString()
        End Get
        Set(ByVal Value As String)
            Me.ClientID = Value
        End Set
    End Property

    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Dim Meldung As String = ""
            Try
                Meldung = Me.oTcpClient.Client.RemoteEndPoint.ToString()
                ' Keeps only the text before the first colon, dropping the port from
                ' "address:port"; if RemoteEndPoint cannot be read, for example after the client
                ' was set to Nothing, an empty string is returned.
                If InStr(1, Meldung, ":") > 1 Then
                    Meldung = Left(Meldung, InStr(1, Meldung, ":") - 1)
                End If
            Catch ex As Exception

            End Try
            Return Meldung
        End Get
    End Property
    Private Sub StreamEmpfang(ByVal Ar As IAsyncResult)
        If c_ISO_TCP_Server.ServerStopped Then Exit Sub
        Try
            Dim readCount As Integer
            SyncLock Me.oTcpClient.GetStream
                If Not Me.oTcpClient.Client.Connected Then
                    Try
                        Me.oTcpClient.Client.Close()
                        Me.oTcpClient = Nothing
                    Catch ex As Exception
                    End Try
                    RaiseEvent Disconnected(Me)
                    Exit Sub
                End If
                readCount = Me.oTcpClient.GetStream.EndRead(Ar)
            End SyncLock
            ' A completed read of 0 bytes means the peer has closed its side.
            If readCount < 1 Then

                RaiseEvent Disconnected(Me)
                Exit Sub

            End If
            Dim cnter As Integer
            If readCount > 0 Then
                Me.LastTimestamp = Date.Now
                For cnter = 0 To readCount - 1
                    ' Bytes that would land past index 1023 are dropped; with AnzahlBuffer 1000
                    ' and a 50-byte read, only 24 bytes are copied but the count becomes 1050.
                    If Me.AnzahlBuffer + cnter < Me.LeseBuffer.Length Then
                        Me.LeseBuffer(Me.AnzahlBuffer + cnter) = Me.SendePuffer(cnter)
                    End If
                Next
                Me.AnzahlBuffer += readCount

            End If
            If Me.AnzahlBuffer > 0 Then
                RaiseEvent TextErhalten(Me)
            Else
                System.Threading.Thread.Sleep(5)

            End If

            SyncLock Me.oTcpClient.GetStream
                ' The read is re-armed only while BeendenFlag is not set; the receive array is
                ' cleared first so bytes left from a longer earlier chunk are not mistaken for new
                ' data.
                If Not BeendenFlag Then
                    Threading.Thread.Sleep(10)
                    System.Array.Clear(SendePuffer, 0, SendePuffer.Length)
                    Me.oTcpClient.GetStream.BeginRead(SendePuffer, 0, 1024, AddressOf StreamEmpfang, Nothing)
                End If
            End SyncLock
        Catch ex As System.IO.IOException
            RaiseEvent Disconnected(Me)
        Catch
        End Try
    End Sub
    Public Sub Send(ByVal Text As Byte())

        SyncLock Me.oTcpClient.GetStream
            ' No completion callback is given, so write errors do not surface in this method.
            Me.oTcpClient.GetStream.BeginWrite(Text, 0, Text.Length, Nothing, Nothing)
        End SyncLock

    End Sub
    Public Sub SendString(ByVal Text As String)
        ' The text is converted with the platform default encoding before it is written.
        Dim sendBytes As [Byte]() = Encoding.Default.GetBytes(Text)

        SyncLock Me.oTcpClient.GetStream
            Me.oTcpClient.GetStream.BeginWrite(sendBytes, 0, sendBytes.Length, Nothing, Nothing)
        End SyncLock

    End Sub
#End Region

End Class
