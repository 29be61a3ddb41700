' Serves one TCP client at a time for a framed protocol: each frame has a 16-byte plain header,
' and the rest is AES-256 encrypted and carries a SHA-1 hash, sequence counters and optional XML.
' NewConnection replaces any current client and starts ActiveConnectionHandler on a new thread.
' The handler checks each frame and answers it with an ACK or NACK built by a GetBytes_ method. It
' raises NewEventMessage or NewReply for XML bodies and, after the first poll, sends requests
' queued by SendMessage. Session ID, counters and key are shared fields that round-trip through an
' encrypted 64-byte file; StartServer loads them and must run first.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Xml

''' <summary>
''' Instance fields hold one session's counters and key, while the Shared fields (flags, state, send
''' queue, debug text) are common to every instance; both the caller's thread and the handler thread
''' read and write them.
''' </summary>
Public Class cFlexC

    ''' <summary>
    ''' Even values are requests and each acknowledgement is its request plus one;
    ''' ProcessEncryptedHeader uses this parity to decide which SPT value to expect, and NACK (255)
    ''' counts as odd.
    ''' </summary>
    Private Enum MessageID As Integer
        Connection_Establish = 0
        Connection_Establish_ACK = 1
        Connection_Reconnect = 2
        Connection_Reconnect_ACK = 3
        Poll_message = 32
        Poll_message_ACK = 33
        Update_Encryption_Key = 64
        Update_Encryption_Key_ACK = 65
        Event_Message = 96
        Event_Message_ACK = 97
        Data_Message = 128
        Date_Message_ACK = 129
        NACK = 255
    End Enum

    ' ServerState 3: Verbindung steht und Nachrichten werden ausgetauscht
    Public Enum eServerState As Integer
        ''' <summary>
        ''' ServerState is kept as a plain Integer: the code sets 0 before start, 1 when listening
        ''' or after a client closes, 2 while a handler runs, 3 once polls arrive, 4 when polls are
        ''' overdue and 5 after a rejected frame; only 3 has a name here.
        ''' </summary>
        Play = 3
    End Enum

    ''' <summary>
    ''' Listener that raises NewConnectionEstablished; StartServer creates a new one when none
    ''' exists or the current one is no longer active.
    ''' </summary>
    Private m_Server As TCP_Server
    ''' <summary>
    ''' The single client being served; NewConnection closes and clears the previous one before
    ''' storing a new record, and the handler clears it when its loop ends.
    ''' </summary>
    Private activeConnection As Connection
    ''' <summary>
    ''' Guards closing and clearing activeConnection between NewConnection and a finishing handler
    ''' thread.
    ''' </summary>
    Private activeConnectionLock As New Object
    ''' <summary>
    ''' Log text; each entry is prepended, so the newest line is at the top, and nothing is added
    ''' unless DebugFlag is set.
    ''' </summary>
    Public Shared DebugString As String = ""
    ''' <summary>
    ''' Stop request shared between threads: NewConnection sets it to make the running handler leave
    ''' its loop, and the handler sets it back to False as its last step, which is what
    ''' NewConnection waits for.
    ''' </summary>
    Public Shared beendenFlag As Boolean
    Public Shared DebugFlag As Boolean
    Public Shared ServerState As Integer = 0
    ''' <summary>
    ''' Outgoing XML requests filled by SendMessage and drained by the handler one entry per pass;
    ''' both sides lock SendBufferLock around it.
    ''' </summary>
    Public Shared SendMessageBuffer As New Queue(Of Byte())
    ''' <summary>
    ''' Time of the most recent poll; its default value means no poll has been seen yet, which keeps
    ''' the overdue check switched off.
    ''' </summary>
    Public Shared LastPollMessage As DateTime
    ''' <summary>
    ''' Seconds allowed between polls before the handler moves to state 4 and raises error 4000 plus
    ''' the elapsed seconds.
    ''' </summary>
    Public Shared PollIntervall As Integer = 30
    Public Shared PollTimerZones As Integer = 300000
    Public Shared PollTimerArea As Integer = 600000

    ''' <summary>
    ''' Path of the encrypted 64-byte value file shared by SaveValuesToFile and ReadValuesFromFile.
    ''' </summary>
    Public FilePath As String = ""
    ''' <summary>
    ''' Busy flag checked by both file methods, which wait on it by polling rather than by locking.
    ''' </summary>
    Private FileInUse As Boolean

    ''' <summary>
    ''' Written big-endian into bytes 4..7 of every reply; a new value is made by the connection
    ''' establish ACK.
    ''' </summary>
    Private mSessionID As UInt32
    ''' <summary>
    ''' Peer's counter: a new request must carry the stored value plus one, an acknowledgement the
    ''' stored value itself.
    ''' </summary>
    Private SPTSequenceNumber As UInt32
    ''' <summary>
    ''' Own counter, set randomly by the establish ACK and increased by one for each data frame
    ''' sent.
    ''' </summary>
    Private RCTSequenceNumber As UInt32
    Private SPTAccountCode As UInt32
    Private RCTIdentifier As UInt32
    ''' <summary>
    ''' Taken from bytes 4..7 of every incoming header; its numeric band decides which message IDs
    ''' the handler accepts.
    ''' </summary>
    Private ConnID As UInt32
    ''' <summary>
    ''' Key ID set by Update_EncKey and persisted with the other values; no frame built here carries
    ''' it.
    ''' </summary>
    Private EncryptID As UInt32

    ''' <summary>
    ''' 32-byte AES-256 key for frame bodies; replaced by Update_EncKey and persisted with the
    ''' counters.
    ''' </summary>
    Private encKeyBin(31) As Byte

    ''' <summary>
    ''' Builds the XML requests for SendMessage; created by StartServer with the supplied
    ''' credentials.
    ''' </summary>
    Private flex As FleXML

    ''' <summary>
    ''' Nothing is set up here; StartServer creates flex and the listener, so it has to run before
    ''' SendMessage.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' These events are raised on the connection handler thread (setup errors on the caller's
    ''' thread), so subscribers run there and must move to a UI thread themselves.
    ''' </summary>
    Public Event NewEventMessage As EventHandler(Of NewFlexCEventMessageEventArgs)
    Public Event NewReply As EventHandler(Of NewFlexXMLReplyEventArgs)
    Public Event NewError As EventHandler(Of NewFlexCErrorEventArgs)

    ''' <summary>
    ''' These private properties wrap the matching fields without any checks.
    ''' </summary>
    Private Property SPTSequenceNo As UInt32
        Get
            Return SPTSequenceNumber
        End Get
        Set(value As UInt32)
            SPTSequenceNumber = value
        End Set
    End Property
    Private Property RCTSequenceNo As UInt32
        Get
            Return RCTSequenceNumber
        End Get
        Set(value As UInt32)
            RCTSequenceNumber = value
        End Set
    End Property
    Private Property Session_ID As UInt32
        Get
            Return mSessionID
        End Get
        Set(value As UInt32)
            mSessionID = value
        End Set
    End Property
    Private Property ConnectionID As UInt32
        Get
            Return ConnID
        End Get
        Set(value As UInt32)
            ConnID = value
        End Set
    End Property
    Private Property EncryptionId As UInt32
        Get
            Return EncryptID
        End Get
        Set(value As UInt32)
            EncryptID = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through activeConnection, so calling it while no client is connected dereferences
    ''' Nothing and throws.
    ''' </summary>
    Public ReadOnly Property ActiveIP As String
        Get
            Return activeConnection.IP
        End Get
    End Property

    ''' <summary>
    ''' One argument object is reused for every NewError, with ErrorCode overwritten each time; a
    ''' subscriber that keeps the object will later see other codes.
    ''' </summary>
    Private errorCode As New NewFlexCErrorEventArgs(0)
    ''' <summary>
    ''' Returns True when the encryption library already reports itself active, or after activating
    ''' it with the license file path and two passphrases. Returns False when activation reports
    ''' zero or less, or when a call throws (error 1001). SaveValuesToFile, ReadValuesFromFile and
    ''' the handler call it before using the library.
    ''' </summary>
    Public Function CheckElseActivateEncrypt() As Boolean
        Try
            If FlexEncrypt.check_dll_activated = 0 Then
                Dim path As String = "FlexcEncryptionLicense.xml"

                ' this string needs to be altered according to the security guards requiremens
                ' -----------------------------------------------------------------------------------------
                Dim passphrase1 As String = "YOUR_PASSPHRASE_1"
                Dim passphrase2 As String = "YOUR_PASSPHRASE_2"
                ' -----------------------------------------------------------------------------------------

                Dim passphrase11(passphrase1.Length + 1) As Char
                Dim passphrase12(passphrase2.Length + 1) As Char
                Dim path_activation(path.Length + 1) As Char

                ' The target arrays are two elements longer than the text, so each copied string
                ' is followed by NUL chars when handed to the library.
                Array.Copy(passphrase1.ToCharArray, passphrase11, passphrase1.Length)
                Array.Copy(passphrase2.ToCharArray, passphrase12, passphrase2.Length)
                Array.Copy(path.ToCharArray, path_activation, path.Length)

                ' A positive result counts as success; zero or negative is logged and returned as
                ' False without raising NewError.
                If FlexEncrypt.activate_dll(path_activation, passphrase11, passphrase12) > 0 Then
                    If DebugFlag Then DebugString = "Encryption Dll activated successfuly" & vbNewLine & DebugString
                    Return True
                Else
                    If DebugFlag Then DebugString = "activating encryption Dll failed" & vbNewLine & DebugString
                    Return False
                End If
            End If
            ' Library already active: nothing else to do.
            Return True
        Catch ex As Exception
            If DebugFlag Then DebugString = "ex1: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1001
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Packs counters, IDs and key into 64 bytes, encrypts them and writes them at the start of
    ''' Path; returns True only when the write succeeded. An encKey argument that is not exactly 32
    ''' bytes writes neither that key nor encKeyBin.
    ''' </summary>
    Public Function SaveValuesToFile(Path As String, Optional encKey() As Byte = Nothing) As Boolean
        Try
            Dim Password(31) As Byte
            Dim iv(15) As Byte
            ' Layout in host byte order: 0..3 SPT, 4..7 RCT, 8..11 ConnectionID, 12..15
            ' EncryptionId, 16..19 Session_ID, 20..31 filler, 32..63 key; ReadValuesFromFile reads
            ' the same offsets.
            Dim Values_Byte(63) As Byte
            Dim i%

            BitConverter.GetBytes(Me.SPTSequenceNo).CopyTo(Values_Byte, 0)
            BitConverter.GetBytes(Me.RCTSequenceNo).CopyTo(Values_Byte, 4)
            BitConverter.GetBytes(Me.ConnectionID).CopyTo(Values_Byte, 8)
            BitConverter.GetBytes(Me.EncryptionId).CopyTo(Values_Byte, 12)
            BitConverter.GetBytes(Me.Session_ID).CopyTo(Values_Byte, 16)

            ' Filler bytes are set to 1 and are not read back.
            For i = 20 To 31
                Values_Byte(i) = 1
            Next

            ' A key passed in replaces encKeyBin in the file only; the field itself is not
            ' changed.
            If encKey Is Nothing Then
                For i = 0 To 31
                    Values_Byte(32 + i) = Me.encKeyBin(i)
                Next
            Else
                If encKey.Length = 32 Then
                    For i = 0 To 31
                        Values_Byte(32 + i) = encKey(i)
                    Next
                End If
            End If

            ' When the library cannot be activated nothing is written and the method returns
            ' False.
            If Me.CheckElseActivateEncrypt Then
                ' encrypt values
                Dim Cypher2(63) As Byte
                ' The whole 64-byte block is encrypted into Cypher2, and exactly 64 bytes of it
                ' are written below.
                Dim outLen As Integer = 64
                'AES-256 encryption
                FlexEncrypt.aes256_cbc_encrypt_message(Password, iv, Values_Byte, 0, 64, Cypher2, 0, outLen)

                Dim err As Boolean = False
                Dim start As Date = DateTime.Now
                ' Waits for the other file method to release FileInUse; TimeSpan.Seconds is the
                ' seconds component, so the wait gives up after about three seconds with error
                ' 1004.
                Do Until Me.FileInUse = False
                    If (DateTime.Now - start).Seconds > 2 Then
                        If Me.DebugFlag Then DebugString = "999 couldn't write file - in use" & vbNewLine & DebugString
                        errorCode.ErrorCode = 1004
                        RaiseEvent NewError(Me, errorCode)
                        Return False
                    End If
                    Thread.Sleep(5)
                Loop

                ' Claims the file before opening it; the flag is released after closing.
                Me.FileInUse = True
                ' OpenOrCreate does not truncate; writing 64 bytes from position 0 overwrites an
                ' existing file of this layout in place.
                Using fs As New FileStream(Path, FileMode.OpenOrCreate)
                    Try
                        fs.Position = 0
                        fs.Write(Cypher2, 0, 64)
                    Catch ex As Exception
                        If Me.DebugFlag Then DebugString = "ex102: " & ex.ToString & vbNewLine & DebugString
                        errorCode.ErrorCode = 1003
                        RaiseEvent NewError(Me, errorCode)
                        err = True
                    End Try
                    fs.Close()
                    Me.FileInUse = False
                End Using
                ' A write failure has already raised 1003 and falls through to return False.
                If Not err Then Return True
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex101: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1002
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Loads counters, IDs and key when the file exists, is free within about three seconds and
    ''' yields exactly 64 bytes; otherwise the fields keep their values and False is returned.
    ''' Unlike the save, a busy file returns False without raising NewError.
    ''' </summary>
    Private Function ReadValuesFromFile(Path As String) As Boolean
        Try
            If Me.DebugFlag Then DebugString = "Read FENC: " & Path & vbNewLine & DebugString
            If File.Exists(Path) Then
                Dim iv(15) As Byte, fileData(63) As Byte
                Dim Password(31) As Byte

                Dim start As Date = DateTime.Now
                Do Until Me.FileInUse = False
                    If (DateTime.Now - start).Seconds > 2 Then
                        If Me.DebugFlag Then DebugString = "999 couldn't open file - in use" & vbNewLine & DebugString
                        Return False
                    End If
                    Thread.Sleep(5)
                Loop
                Dim OpenFlag As Integer = 0

                'read file
                Me.FileInUse = True
                Using fs As New FileStream(Path, FileMode.Open)
                    OpenFlag = fs.Read(fileData, 0, 64)
                    fs.Close()
                End Using
                Me.FileInUse = False

                ' A shorter file leaves every field untouched.
                If OpenFlag = 64 Then
                    If Me.CheckElseActivateEncrypt Then

                        'Decode encoded data bytes from file
                        Dim Output(63) As Byte
                        Dim OutLen As Integer = 64
                        FlexEncrypt.aes256_cbc_decrypt_message(Password, iv, fileData, 0, 64, Output, 0, OutLen)

                        If Output IsNot Nothing Then
                            ' Offsets match the layout written by SaveValuesToFile; the filler
                            ' bytes 20..31 are skipped.
                            Me.SPTSequenceNo = BitConverter.ToUInt32(Output, 0)       'SPTSequenceNumber 0..3
                            Me.RCTSequenceNo = BitConverter.ToUInt32(Output, 4)          'RCT sequenceNumber 4..7
                            Me.ConnectionID = BitConverter.ToUInt32(Output, 8)         'ConnectionID 8..11
                            Me.EncryptionId = BitConverter.ToUInt32(Output, 12)      'EncryptionKeyID 12..15
                            Me.Session_ID = BitConverter.ToUInt32(Output, 16)          'Session ID

                            ' The key occupies the last 32 bytes of the block.
                            For i% = 0 To 31
                                Me.encKeyBin(i) = Output(32 + i)
                            Next

                            If Me.DebugFlag Then DebugString = "Load values succeeded: SessionID: " & Me.Session_ID & ", SPTSequenceNo: " & Me.SPTSequenceNo & ", RCTSequenceNo: " & Me.RCTSequenceNo & ", ConnectionID: " & Me.ConnectionID & ", EncryptionId: " & Me.EncryptionId & vbNewLine & DebugString

                            Return True
                        End If
                    End If
                End If
            Else
                If Me.DebugFlag Then DebugString = "404: Value file not found" & vbNewLine & DebugString
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex100: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1005
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Loads the persisted values, creates the XML builder and starts a listener on Port. Returns
    ''' True when a new listener was created, False when one is already active or setup throws
    ''' (error 1006).
    ''' </summary>
    Public Function StartServer(Port As Integer, User As String, PW As String) As Boolean
        Try
            'read values from File
            Me.FileInUse = False
            ' The result is not checked: without a readable file the counters, IDs and key keep
            ' their current values.
            Me.ReadValuesFromFile(Me.FilePath)

            If Me.flex IsNot Nothing Then Me.flex = Nothing
            ' A fresh builder is made on every call, so new credentials take effect.
            Me.flex = New FleXML(User, PW)
            If Me.DebugFlag Then DebugString = "starting server: " & Port & "; " & User & "; " & "***" & vbNewLine & DebugString
            If Me.m_Server Is Nothing Then
                Me.m_Server = New TCP_Server(Port)
                ' Each new listener gets its own subscription to NewConnection.
                AddHandler Me.m_Server.NewConnectionEstablished, AddressOf NewConnection
                If Me.DebugFlag Then DebugString = "Server started" & vbNewLine & DebugString
                Me.ServerState = 1
                Return True
            Else
                ' An existing but inactive listener is replaced by a new one rather than
                ' restarted.
                If Not Me.m_Server.active Then
                    Me.m_Server = New TCP_Server(Port)
                    AddHandler Me.m_Server.NewConnectionEstablished, AddressOf NewConnection
                    If Me.DebugFlag Then DebugString = "Server started" & vbNewLine & DebugString
                    Me.ServerState = 1
                    Return True
                Else
                    ' Already listening: the method returns False without touching the running
                    ' listener.
                    If Me.DebugFlag Then DebugString = "Server already running " & vbNewLine & DebugString
                End If
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex2: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1006
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Stops the listener and the current client. Exceptions from the first step are ignored, so
    ''' with no listener present the client is still closed, and the final log line is written in
    ''' every case.
    ''' </summary>
    Public Sub EndServer()
        Try
            If Me.m_Server.active Then
                Me.m_Server.EndThread()
                Me.m_Server = Nothing
                If Me.DebugFlag Then DebugString = "Server Thread aborted" & vbNewLine & DebugString
            End If
        Catch ex As Exception
        End Try
        Try
            If Me.activeConnection IsNot Nothing Then
                ' Closes the socket, aborts the handler thread and forgets the record.
                Me.activeConnection.mClient.Close()
                Me.activeConnection.WorkingThread.Abort()
                Me.activeConnection = Nothing
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex3: " & ex.ToString & vbNewLine & DebugString
        End Try
        If Me.DebugFlag Then DebugString = "Client connection closed" & vbNewLine & DebugString
    End Sub

    ''' <summary>
    ''' Runs when the listener accepts a client. An existing client is shut down first so that one
    ''' connection is served, then a handler thread is started for the new TcpClient and recorded in
    ''' activeConnection.
    ''' </summary>
    Private Sub NewConnection(sender As Object, e As NewConnectionEventArgs)
        Try
            If Me.activeConnection IsNot Nothing Then
                ' Asks the old handler to leave its loop; the handler clears the flag as its last
                ' step, which ends this wait early.
                beendenFlag = True
                Dim start As Date = DateTime.Now
                Do Until beendenFlag = False
                    ' TimeSpan.Seconds above 1 means the wait gives up after about two seconds and
                    ' goes on to force the close.
                    If (DateTime.Now - start).Seconds > 1 Then Exit Do
                    Thread.Sleep(5)
                Loop
                ' Under the lock the old socket is closed and its thread aborted; the record is
                ' cleared even when either call throws.
                SyncLock (Me.activeConnectionLock)
                    Try
                        Me.activeConnection.mClient.Close()
                        Me.activeConnection.WorkingThread.Abort()
                    Catch ex As Exception
                        If Me.DebugFlag Then DebugString = "oldCon: " & ex.ToString & vbNewLine & DebugString
                    Finally
                        Try
                            Me.activeConnection.mClient = Nothing
                            Me.activeConnection = Nothing
                        Catch
                        Finally
                            Me.activeConnection = Nothing
                        End Try
                    End Try
                End SyncLock

            End If
            ' The thread starts before activeConnection is assigned, so the handler may already be
            ' running when the record is stored.
            Dim t As New Thread(Sub() Me.ActiveConnectionHandler(e.mTcpClient))
            t.Start()
            Dim Connection As New Connection(e.mTcpClient, t)
            If Me.DebugFlag Then DebugString = "new connection with: " & Connection.IP & vbNewLine & DebugString
            ' ActiveIP and EndServer read this record.
            Me.activeConnection = Connection
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex4: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1007
            RaiseEvent NewError(Me, errorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Copies length bytes from index in reverse order, turning the wire's big-endian field into
    ''' the order BitConverter expects on a little-endian host. Example: 00 00 01 02 becomes 02 01
    ''' 00 00, which ToUInt32 reads as 258.
    ''' </summary>
    Private Function ChangeByteOrderIncoming(Buffer As Byte(), index As Integer, length As Integer) As Byte()
        Dim res(length - 1) As Byte, a As Integer = 0
        For i% = index + length - 1 To index Step -1
            res(a) = Buffer(i)
            a += 1
        Next
        Return res
    End Function

    ''' <summary>
    ''' Inverse for outgoing fields: 258 gives GetBytes 02 01 00 00, returned as 00 00 01 02.
    ''' </summary>
    Private Function ChangeByteOrderOutgoingU32(Value As UInt32) As Byte()
        Dim arr() As Byte = BitConverter.GetBytes(Value)
        Dim res(3) As Byte, a As Integer = 0
        For i% = 3 To 0 Step -1
            res(a) = arr(i)
            a += 1
        Next
        Return res
    End Function

    ''' <summary>
    ''' Decodes the 16-byte plain header: frame version from byte 1, frame length from bytes 2..3
    ''' into the ByRef length, ConnectionID from bytes 4..7. It has no return type, so it returns a
    ''' boxed Boolean that the caller tests directly.
    ''' </summary>
    Private Function ProcessNonEncryptedHeader(byteBuffer As Byte(), ByRef length As Integer)
        Try
            Dim firstByte As Byte = byteBuffer(0)

            Dim versionVar As Byte = 0
            Dim versionRev As Byte = 0
            ' Low nibble of byte 1 is the revision, high nibble the variant; 0x12 is logged as
            ' version 1.2.
            If (byteBuffer(1) And &H1UL) <> 0 Then versionRev += 1
            If (byteBuffer(1) And &H2UL) <> 0 Then versionRev += 2
            If (byteBuffer(1) And &H4UL) <> 0 Then versionRev += 4
            If (byteBuffer(1) And &H8UL) <> 0 Then versionRev += 8
            If (byteBuffer(1) And &H10UL) <> 0 Then versionVar += 1
            If (byteBuffer(1) And &H20UL) <> 0 Then versionVar += 2
            If (byteBuffer(1) And &H40UL) <> 0 Then versionVar += 4
            If (byteBuffer(1) And &H80UL) <> 0 Then versionVar += 8

            ' Length counts 16-byte blocks beyond a 64-byte base: byte 3 plus bits 0..1 of byte 2
            ' worth 256 and 512. Example: byte 2 = 01, byte 3 = 02 gives 258 blocks, so 64 + 258 *
            ' 16 = 4192 bytes.
            length = byteBuffer(3)
            If (byteBuffer(2) And &H1UL) <> 0 Then length += &H100
            If (byteBuffer(2) And &H2UL) <> 0 Then length += &H200
            length = &H40 + length * &H10

            ' Every frame overwrites ConnectionID, which the handler then uses to choose the
            ' accepted message IDs.
            Me.ConnectionID = BitConverter.ToUInt32(Me.ChangeByteOrderIncoming(byteBuffer, 4, 4), 0)
            If Me.DebugFlag Then DebugString = "received Header: Frameversion= " & versionVar & "." & versionRev & ", length: " & length & "(" & byteBuffer(3) & "), conID: " & Me.ConnectionID & vbNewLine & DebugString
            Return True
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex5: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1008
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Validates a decrypted frame whose plain header has been copied back into bytes 0..15. It
    ''' reads sequence numbers, account code, identifier and message ID, checks the SHA-1 hash, then
    ''' the counters; M_ID and RandomData are returned ByRef along with the result code listed
    ''' below.
    ''' </summary>
    Private Function ProcessEncryptedHeader(buffer As Byte(), ByRef M_ID As MessageID, ByRef RandomData As Byte()) As Byte
        '0=ok
        '1=Sequenznummer stimmt nicht
        '2=Hash stimmt nicht
        '3=Fehler
        Try
            ' Fields after the header are big-endian: 16..19 SPT, 20..23 RCT, 24..27 account code,
            ' 28..31 identifier; the last two are stored and echoed in every reply.
            Dim sptSequenceNumber As UInt32 = BitConverter.ToUInt32(ChangeByteOrderIncoming(buffer, 16, 4), 0)
            If Me.DebugFlag Then DebugString = "SPTSequNo: " & sptSequenceNumber & " " & buffer(16).ToString("X2") & buffer(17).ToString("X2") & buffer(18).ToString("X2") & buffer(19).ToString("X2") & vbNewLine & DebugString
            Dim rctSequenceNumber As UInt32 = BitConverter.ToUInt32(ChangeByteOrderIncoming(buffer, 20, 4), 0)
            If Me.DebugFlag Then DebugString = "RCTSequNo: " & rctSequenceNumber & " " & buffer(20).ToString("X2") & buffer(21).ToString("X2") & buffer(22).ToString("X2") & buffer(23).ToString("X2") & vbNewLine & DebugString
            Me.SPTAccountCode = BitConverter.ToUInt32(ChangeByteOrderIncoming(buffer, 24, 4), 0)
            Me.RCTIdentifier = BitConverter.ToUInt32(ChangeByteOrderIncoming(buffer, 28, 4), 0)
            ' Byte 34, inside the sender info, carries the message ID.
            M_ID = CType(buffer(34), MessageID)

            Dim receivedHash(19) As Byte
            Dim Text As String = LSet("rec Hash: ", 12)
            ' The hash field is copied out and then zeroed in place, so the SHA-1 below covers the
            ' frame as the sender hashed it; this changes the caller's buffer.
            For i As Integer = 0 To 19
                receivedHash(i) = buffer(44 + i)
                If Me.DebugFlag Then Text &= buffer(44 + i).ToString("X2") & " "
                buffer(44 + i) = 0
            Next
            Text &= vbNewLine & LSet("own Hash: ", 12)
            'prepare hash
            Dim HashValue As Byte()
            Using sha As New SHA1CryptoServiceProvider()
                ' Hash covers all bytes, header and body included, matching how the GetBytes_
                ' methods compute it before encrypting.
                HashValue = sha.ComputeHash(buffer)
            End Using

            If Me.DebugFlag Then
                For i As Integer = 0 To 19
                    Text &= HashValue(i).ToString("X2") & " "
                Next
            End If
            If receivedHash.SequenceEqual(HashValue) Then
                If Me.DebugFlag Then DebugString = "Message Hash matching (" & M_ID & ")" & vbNewLine & DebugString
                ' Bytes 36..43 are the random or extended header data echoed in replies; for data
                ' frames bytes 36..39 hold the total length and byte 40 the first-packet marker.
                ReDim RandomData(7)
                Array.Copy(buffer, 36, RandomData, 0, 8)

                ' And binds tighter than Or: a request (even ID) needs stored SPT + 1, an
                ' acknowledgement (odd ID) the stored SPT, and a connection establish passes with
                ' any SPT. Example: stored 41, a poll with 42 passes and 42 is stored; a second
                ' poll with 42 fails.
                If Me.SPTSequenceNo + 1 = sptSequenceNumber And M_ID Mod 2 = 0 Or _
                    (Me.SPTSequenceNo = sptSequenceNumber And M_ID Mod 2 = 1) Or _
                    (M_ID = MessageID.Connection_Establish) Then
                    ' SPT is stored before the RCT check, so a frame rejected for its RCT still
                    ' advances SPT.
                    Me.SPTSequenceNo = sptSequenceNumber
                    If rctSequenceNumber = Me.RCTSequenceNo Or M_ID = MessageID.Connection_Establish Then
                        If Me.DebugFlag Then DebugString = "SPT & RCT sequence numbers matching" & vbNewLine & DebugString
                        Return 0
                    ElseIf rctSequenceNumber + 1 = Me.RCTSequenceNo Then
                        Return 0
                    Else
                        ' Codes raised here: 5001 for RCT, 5003 for SPT, 5002 for the hash; each
                        ' failure leads to a NACK and a closed connection in the handler.
                        errorCode.ErrorCode = 5001
                        RaiseEvent NewError(Me, errorCode)
                        If Me.DebugFlag Then DebugString = "RCT sequence numbers NOT matching (" & rctSequenceNumber & "/" & Me.RCTSequenceNo & ")" & vbNewLine & DebugString
                        Return 1
                    End If
                Else
                    errorCode.ErrorCode = 5003
                    RaiseEvent NewError(Me, errorCode)
                    If Me.DebugFlag Then DebugString = "SPT sequence numbers NOT matching (" & sptSequenceNumber & "/" & Me.SPTSequenceNo & ")" & vbNewLine & DebugString
                    Return 1
                End If
            Else
                errorCode.ErrorCode = 5002
                RaiseEvent NewError(Me, errorCode)
                If Me.DebugFlag Then DebugString = "Message Hash not matching (" & M_ID & "): " & vbNewLine & Text & DebugString
                Return 2
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex11: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1009
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return 3
    End Function

    ''' <summary>
    ''' Per-client loop on its own thread, ending when the client disconnects, beendenFlag is set, a
    ''' send fails or a frame is rejected. Each pass reads at most one frame, answers it, parses any
    ''' XML body, saves the values to FilePath, sends at most one queued request and checks poll
    ''' timing; the Finally block resets the state and releases the socket.
    ''' </summary>
    Private Sub ActiveConnectionHandler(m_TCPClient As TcpClient)
        Try
            ' Remote address is read once and used in the log lines.
            Dim remote_ip As String = DirectCast((m_TCPClient.Client.RemoteEndPoint), IPEndPoint).Address.ToString()
            Dim m_NetworkStream As NetworkStream = m_TCPClient.GetStream()
            Try
                Dim MorePacketsNeeded As Boolean = False
                Dim successFlag As Boolean = False
                Dim lastError As Integer = 0
                Dim eventMessage As String = ""
                ' 2 marks a connected client that has not yet sent a poll.
                ServerState = 2

                ' Besides frame handling, every pass saves the values to FilePath, including
                ' passes where no data arrived.
                Do While m_TCPClient.Connected And Not beendenFlag
                    Try
                        ' Acting only when bytes are waiting lets the loop reach the send queue
                        ' and poll timer between frames.
                        If m_NetworkStream.DataAvailable Then
                            ' The fixed 16-byte plain header is read first; it alone tells how
                            ' long the frame is.
                            Dim byteBuffer(15) As Byte      'Standard Message Header
                            Dim length As Integer = m_NetworkStream.Read(byteBuffer, 0, byteBuffer.Length)
                            If Me.DebugFlag Then DebugString = "Header received (" & length & " Bytes) from " & remote_ip & " at " & Date.Now.ToLongTimeString & ":" & Date.Now.Millisecond & vbNewLine & DebugString
                            Dim messageLength As Integer = 0
                            If ProcessNonEncryptedHeader(byteBuffer, messageLength) Then
                                ' The buffer grows to the full frame size while keeping the
                                ' header, and the rest is read from offset 16.
                                ReDim Preserve byteBuffer(messageLength - 1)
                                length += m_NetworkStream.Read(byteBuffer, 16, byteBuffer.Length - 16)
                                Dim start As Date = DateTime.Now
                                ' Keeps reading until the frame is complete or TimeSpan.Seconds
                                ' exceeds 2 (about three seconds); a short frame still goes on to
                                ' decryption with the bytes that arrived.
                                Do Until length >= messageLength OrElse (DateTime.Now - start).Seconds > 2
                                    If m_NetworkStream.DataAvailable Then length += m_NetworkStream.Read(byteBuffer, length, byteBuffer.Length - length)
                                    Thread.Sleep(5)
                                Loop

                                If Me.DebugFlag Then DebugString = "Body received (" & length & "/" & messageLength & " Bytes -> " & (DateTime.Now - start).Milliseconds & "ms) from " & remote_ip & " at " & Date.Now.ToLongTimeString & ":" & Date.Now.Millisecond & vbNewLine & DebugString
                                Dim msgBody As String = "-"
                                Dim mMessageID As Byte = 0
                                Dim RandomData(7) As Byte
                                Dim bytesToSend() As Byte
                                ' Without an active encryption library the frame is read but not
                                ' answered.
                                If Me.CheckElseActivateEncrypt Then
                                    ' Connection IDs below 1000000000 do not use the stored key:
                                    ' encKeyBin is replaced by a new 32-byte array before
                                    ' decryption.
                                    If Me.ConnectionID < 1000000000 Then
                                        ReDim Me.encKeyBin(31)
                                    End If

                                    Dim iv(16) As Byte, encBytes(messageLength - 1) As Byte, outLen%

                                    ' Only bytes after the plain header are encrypted; the
                                    ' plaintext lands at the same offsets in encBytes.
                                    FlexEncrypt.aes256_cbc_decrypt_message(Me.encKeyBin, iv, byteBuffer, 16, length - 16, encBytes, 16, outLen)

                                    ' Copying the header back gives ProcessEncryptedHeader the
                                    ' whole frame it hashes.
                                    For i As Integer = 0 To 15
                                        encBytes(i) = byteBuffer(i)
                                    Next

                                    ' 0 means hash and counters passed; 1, 2 and 3 take the NACK
                                    ' branch below.
                                    Dim headerResult As Byte = ProcessEncryptedHeader(encBytes, mMessageID, RandomData)
                                    Select Case headerResult
                                        Case 0
                                            ' The connection ID band limits the accepted messages:
                                            ' 100000000..999999999 allows establish,
                                            ' 1000000000..1999999999 establish or reconnect,
                                            ' 2000000000..2999999999 the session messages; other
                                            ' IDs are only logged.
                                            Select Case Me.ConnectionID
                                                Case 100000000 To 999999999
                                                    Select Case mMessageID
                                                        Case MessageID.Connection_Establish
                                                            If Me.DebugFlag Then DebugString = "--> Received CONNECTION ESTABLISH" & vbNewLine & vbNewLine & DebugString
                                                            ' The establish ACK creates a new Session_ID in
                                                            ' 2000000000..2000999998, inside the session band,
                                                            ' and a new RCT counter.
                                                            bytesToSend = Me.GetBytes_ConnectionEstablishACK(byteBuffer(1), RandomData)
                                                        Case Else
                                                            If Me.DebugFlag Then DebugString = "Received message: Message ID not supported: " & mMessageID & vbNewLine & DebugString
                                                    End Select
                                                Case 1000000000 To 1999999999
                                                    Select Case mMessageID
                                                        Case MessageID.Connection_Establish
                                                            If Me.DebugFlag Then DebugString = "--> Received CONNECTION ESTABLISH" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Me.GetBytes_ConnectionEstablishACK(byteBuffer(1), RandomData)
                                                        Case MessageID.Connection_Reconnect
                                                            If Me.DebugFlag Then DebugString = "--> Received CONNECTION RECONNECT" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Me.GetBytes_ReConnectACK(byteBuffer(1), RandomData)
                                                        Case Else
                                                            If Me.DebugFlag Then DebugString = "Received message: Message ID not supported: " & mMessageID & vbNewLine & DebugString
                                                    End Select
                                                Case 2000000000 To 2999999999
                                                    Select Case mMessageID
                                                        Case MessageID.Connection_Reconnect
                                                            If Me.DebugFlag Then DebugString = "--> Received CONNECTION RECONNECT" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Me.GetBytes_ReConnectACK(byteBuffer(1), RandomData)
                                                        Case MessageID.Data_Message
                                                            If Me.DebugFlag Then DebugString = "--> Received DATA MESSAGE" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Nothing
                                                        Case MessageID.Date_Message_ACK
                                                            If Me.DebugFlag Then DebugString = "--> Received DATA ACK MESSAGE" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Nothing
                                                        Case MessageID.Event_Message
                                                            If Me.DebugFlag Then DebugString = "--> Received EVENT MESSAGE" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Me.GetBytes_EventACK(byteBuffer(1), RandomData)
                                                        Case MessageID.Poll_message
                                                            If Me.DebugFlag Then DebugString = "--> Received POLL MESSAGE" & vbNewLine & vbNewLine & DebugString
                                                            bytesToSend = Me.GetBytes_PollACK(byteBuffer(1), RandomData)
                                                            ' Each poll refreshes the overdue timer; the first
                                                            ' one sets successFlag, which unlocks sending queued
                                                            ' requests, and moves the state to 3.
                                                            Me.LastPollMessage = DateTime.Now
                                                            If Not successFlag Then
                                                                successFlag = True
                                                                Me.ServerState = 3
                                                            End If
                                                            ' Leaves the overdue state as soon as a poll
                                                            ' arrives.
                                                            If Me.ServerState = 4 Then Me.ServerState = 3
                                                        Case MessageID.Update_Encryption_Key
                                                            If Me.DebugFlag Then DebugString = "--> Received UPDATE ENCRYPTION KEY MESSAGE" & vbNewLine & vbNewLine & DebugString
                                                            ' The ACK is built before Update_EncKey replaces the
                                                            ' key, so it is encrypted under the old key;
                                                            ' swapping these calls would change that.
                                                            bytesToSend = Me.GetBytes_UpdateEncryptionAck(byteBuffer(1), RandomData)
                                                            Me.Update_EncKey(encBytes)
                                                        Case MessageID.NACK
                                                            If Me.DebugFlag Then DebugString = "--> Received NACK" & vbNewLine & vbNewLine & DebugString
                                                            'send vorher ist ok
                                                        Case Else
                                                            If Me.DebugFlag Then DebugString = "Received message: Message ID not supported: " & mMessageID & vbNewLine & DebugString
                                                            bytesToSend = Nothing
                                                    End Select
                                                    ' An accepted session message clears the
                                                    ' rejected-frame state 5.
                                                    If Me.ServerState = 5 Then Me.ServerState = 3
                                                Case Else
                                                    If Me.DebugFlag Then DebugString = "Received message: connection ID out of range" & vbNewLine & DebugString
                                            End Select

                                            ' The reply is written before any body is parsed; an
                                            ' IO failure raises 1010 and ends the loop.
                                            If bytesToSend IsNot Nothing Then
                                                Try
                                                    m_NetworkStream.Write(bytesToSend, 0, bytesToSend.Length)
                                                Catch ex As IOException
                                                    errorCode.ErrorCode = 1010
                                                    RaiseEvent NewError(Me, errorCode)
                                                    Exit Do
                                                End Try
                                                If Me.DebugFlag Then DebugString = "Received message: matching ACK message send" & vbNewLine & DebugString
                                            End If

                                            ' Frames longer than 64 bytes carry a body at offset
                                            ' 64 of the decrypted buffer.
                                            If messageLength > 64 Then
                                                'get XML part
                                                If mMessageID = MessageID.Data_Message Then
                                                    ' In VB a Dim without initializer inside the loop
                                                    ' keeps its value from the previous pass, which is
                                                    ' what carries bodyLength and receivedLength from
                                                    ' one chunk to the next.
                                                    Dim bodyLength As Integer, receivedLength As UInteger
                                                    msgBody = System.Text.Encoding.UTF8.GetString(encBytes, 64, byteBuffer.Length - 64)
                                                    Try
                                                        Dim fertig As Boolean = False
                                                        ' Total body length comes big-endian from frame
                                                        ' bytes 36..39; RandomData(4), frame byte 40, is 1
                                                        ' on the first packet and 0 on later ones.
                                                        Dim dataLen As Integer = BitConverter.ToUInt32(ChangeByteOrderIncoming(RandomData, 0, 4), 0)
                                                        If RandomData(4) = 1 Then
                                                            'first DATA_MESSAGE
                                                            If dataLen > 10240 Then
                                                                ' A body above 10240 bytes arrives in chunks: the
                                                                ' first one is buffered in eventMessage and counted
                                                                ' as 10240 bytes received.
                                                                fertig = False
                                                                MorePacketsNeeded = True
                                                                bodyLength = dataLen
                                                                receivedLength = 10240
                                                                eventMessage = msgBody
                                                                If Me.DebugFlag Then DebugString = "--> DATA MESSAGE chunked (" & dataLen & " --> exceeds 10240 Bytes)" & vbNewLine & vbNewLine & DebugString
                                                            Else
                                                                fertig = True
                                                                MorePacketsNeeded = False
                                                                bodyLength = dataLen
                                                            End If
                                                        ElseIf RandomData(4) = 0 Then
                                                            ' Complete once the bytes counted so far plus this
                                                            ' chunk reach the announced length. Example: 25000
                                                            ' announced, 10240 counted; a 10240-byte chunk gives
                                                            ' 20480 and waits, then a 4560-byte chunk gives
                                                            ' 25040 and completes.
                                                            If bodyLength <= receivedLength + byteBuffer.Length - 64 Then
                                                                fertig = True
                                                                MorePacketsNeeded = False
                                                                msgBody = eventMessage & msgBody
                                                                If Me.DebugFlag Then DebugString = "--> DATA MESSAGE chunked (" & byteBuffer.Length & "/" & bodyLength & " complete)" & vbNewLine & vbNewLine & DebugString
                                                            Else
                                                                receivedLength += 10240
                                                                MorePacketsNeeded = True
                                                                eventMessage &= msgBody
                                                                If Me.DebugFlag Then DebugString = "--> DATA MESSAGE chunked (uncomplete - received: " & receivedLength & " )" & vbNewLine & vbNewLine & DebugString
                                                            End If
                                                        End If
                                                        Dim buffer2Send() As Byte
                                                        ' The DATA ACK reports the full length when the body
                                                        ' is complete and the bytes counted so far
                                                        ' otherwise, big-endian in bytes 36..39.
                                                        If fertig Then
                                                            buffer2Send = Me.ChangeByteOrderOutgoingU32(bodyLength)
                                                        Else
                                                            buffer2Send = Me.ChangeByteOrderOutgoingU32(receivedLength)
                                                        End If
                                                        Dim r1 As String = "", r2 As String = ""
                                                        For i As Integer = 0 To 3
                                                            r1 &= RandomData(i) & " "
                                                            r2 &= buffer2Send(i) & " "
                                                        Next

                                                        buffer2Send.CopyTo(RandomData, 0)
                                                        RandomData(4) = 0
                                                        ' RandomData now holds that count instead of the
                                                        ' peer's length; the builder clears bytes 40..43.
                                                        bytesToSend = Me.GetBytes_DataACK(byteBuffer(1), RandomData)

                                                        ' An IO failure on the ACK raises 1011 and ends the
                                                        ' loop.
                                                        Try
                                                            m_NetworkStream.Write(bytesToSend, 0, bytesToSend.Length)
                                                        Catch ex As IOException
                                                            If Me.DebugFlag Then DebugString = "IO Exception DATA ACK: " & ex.ToString
                                                            errorCode.ErrorCode = 1011
                                                            RaiseEvent NewError(Me, errorCode)
                                                            Exit Do
                                                        End Try
                                                        If Me.DebugFlag Then DebugString = "Received message: matching ACK message send" & vbNewLine &
                                                                "R1: " & r1 & vbNewLine &
                                                                "R2: " & r2 & DebugString

                                                        Try
                                                            ' Only a complete body is parsed; receivedLength is
                                                            ' reset for the next chunked message.
                                                            If fertig Then
                                                                receivedLength = 0
                                                                ' The body holds a header XML and a reply XML
                                                                ' separated by NUL chars; a missing separator makes
                                                                ' Substring throw, reported as 1012.
                                                                Dim Index1 As Integer = msgBody.IndexOf(vbNullChar)
                                                                Dim Index2 As Integer = msgBody.IndexOf(vbNullChar, Index1 + 1)

                                                                Dim xmlStringHeader As String = Me.ReplaceSonderzeichenInXML(msgBody.Substring(0, Index1)).Trim
                                                                ' The second slice starts at the separator itself;
                                                                ' ReplaceSonderzeichenInXML turns that NUL into a
                                                                ' space and Trim removes it.
                                                                Dim xmlStringBody As String = Me.ReplaceSonderzeichenInXML(msgBody.Substring(Index1, Index2 - Index1)).Trim

                                                                'Deserialize XML string
                                                                Dim H As FLEXML_Header
                                                                Using sr As TextReader = New StringReader(xmlStringHeader)
                                                                    Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(FLEXML_Header))
                                                                    H = CType(deserializer.Deserialize(sr), FLEXML_Header)
                                                                End Using
                                                                Dim M As FLEXMLREPLY
                                                                Using sr As TextReader = New StringReader(xmlStringBody)
                                                                    Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(FLEXMLREPLY))
                                                                    M = CType(deserializer.Deserialize(sr), FLEXMLREPLY)
                                                                End Using
                                                                Dim args As New NewFlexXMLReplyEventArgs(H, M)
                                                                ' Subscribers receive the deserialized header and
                                                                ' reply together.
                                                                RaiseEvent NewReply(Me, args)

                                                                msgBody = xmlStringBody
                                                                If Me.DebugFlag Then DebugString = "--> Received message (" & length & " Bytes) from " & remote_ip & vbNewLine & "msgBody: " & msgBody.Replace(Chr(0), " ") & vbNewLine & vbNewLine & DebugString
                                                            End If
                                                        Catch ex As Exception
                                                            msgBody = msgBody.Replace(Chr(0), " ")
                                                            errorCode.ErrorCode = 1012
                                                            RaiseEvent NewError(Me, errorCode)
                                                            If Me.DebugFlag Then DebugString = "ex6.6: Error deserializing XML: " & ex.ToString & vbNewLine & msgBody & vbNewLine & DebugString
                                                        End Try
                                                    Catch ex As Exception
                                                        msgBody = msgBody.Replace(Chr(0), " ")
                                                        If Me.DebugFlag Then DebugString = "ex6.5: Error deserializing XML: " & ex.ToString & vbNewLine & msgBody & vbNewLine & DebugString
                                                        errorCode.ErrorCode = 1013
                                                        RaiseEvent NewError(Me, errorCode)
                                                    End Try
                                                    ' Skips the generic body logging below, as the event
                                                    ' branch does.
                                                    GoTo nextPacket
                                                End If
                                                ' Event bodies hold one XML document ending at the
                                                ' first NUL; it becomes an EVENT_XML raised as
                                                ' NewEventMessage, with failures reported as 1014.
                                                If mMessageID = MessageID.Event_Message Then
                                                    'get XML part

                                                    msgBody = System.Text.Encoding.UTF8.GetString(encBytes, 64, byteBuffer.Length - 64).Trim

                                                    'xml Parser auf EVENT_XML Objekt
                                                    Try
                                                        Dim Index1 As Integer = msgBody.IndexOf(vbNullChar)
                                                        Dim xmlString As String = Me.ReplaceSonderzeichenInXML(msgBody.Substring(0, Index1)).Trim

                                                        'Deserialize XML string
                                                        Dim S As EVENT_XML
                                                        Using sr As TextReader = New StringReader(xmlString)
                                                            Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(EVENT_XML))
                                                            S = CType(deserializer.Deserialize(sr), EVENT_XML)
                                                        End Using

                                                        'Raise Event
                                                        Dim args As New NewFlexCEventMessageEventArgs(S)
                                                        RaiseEvent NewEventMessage(Me, args)

                                                        msgBody = xmlString
                                                        If Me.DebugFlag Then DebugString = "--> Received message (" & length & " Bytes) from " & remote_ip & vbNewLine & "msgBody: " & msgBody.Replace(Chr(0), " ") & vbNewLine & vbNewLine & DebugString
                                                    Catch ex As Exception
                                                        msgBody = msgBody.Replace(Chr(0), " ")
                                                        If Me.DebugFlag Then DebugString = "ex6.5: Error deserializing XML: " & ex.ToString & vbNewLine & msgBody & vbNewLine & DebugString
                                                        errorCode.ErrorCode = 1014
                                                        RaiseEvent NewError(Me, errorCode)
                                                    End Try

                                                    GoTo nextPacket
                                                End If
                                                ' Other bodies, except key updates whose payload
                                                ' Update_EncKey has already taken, are decoded only
                                                ' for the log.
                                                If mMessageID <> MessageID.Update_Encryption_Key Then
                                                    'get XML part
                                                    msgBody = System.Text.Encoding.UTF8.GetString(encBytes, 64, byteBuffer.Length - 64).Trim
                                                    msgBody = ReplaceSonderzeichenInXML(msgBody)
                                                    If Me.DebugFlag Then DebugString = "--> Received message (" & length & " Bytes) from " & remote_ip & vbNewLine & "msgBody: " & msgBody.Replace(Chr(0), " ") & vbNewLine & vbNewLine & DebugString
                                                End If
                                            End If
                                        ' Any rejected frame (result 1, 2 or 3) sets state 5,
                                        ' answers with a NACK and closes the connection.
                                        Case Else
                                            Me.ServerState = 5
                                            ' NACK error codes: 21 for a sequence mismatch, 22 for
                                            ' a hash mismatch, 11 for a processing error.
                                            If headerResult = 1 Then
                                                ' falsche Sequenz
                                                bytesToSend = Me.GetBytes_NACK(byteBuffer(1), RandomData, 21)
                                            ElseIf headerResult = 2 Then
                                                ' Message Hash not matching
                                                bytesToSend = Me.GetBytes_NACK(byteBuffer(1), RandomData, 22)
                                            Else
                                                bytesToSend = Me.GetBytes_NACK(byteBuffer(1), RandomData, 11)
                                            End If
                                            If bytesToSend IsNot Nothing Then
                                                Try
                                                    m_NetworkStream.Write(bytesToSend, 0, bytesToSend.Length)
                                                    ' Closing here leaves the loop; the Finally block
                                                    ' closes again inside its own Try.
                                                    m_NetworkStream.Close()
                                                    m_TCPClient.Close()
                                                    Exit Do
                                                Catch ex As IOException
                                                    errorCode.ErrorCode = 1010
                                                    RaiseEvent NewError(Me, errorCode)
                                                    Exit Do
                                                End Try
                                            End If
                                    End Select
                                End If


' Target of the GoTo statements that skip the remaining body handling for data and event frames.
nextPacket:
                            End If
                            If Me.DebugFlag Then DebugString = "--------------------------------------------------------" & vbNewLine & DebugString
                        End If
                    Catch ex As Exception
                        If Me.DebugFlag Then DebugString = "ex6.1: " & ex.ToString & vbNewLine & DebugString
                        errorCode.ErrorCode = 1015
                        RaiseEvent NewError(Me, errorCode)
                    End Try

                    'save values to file
                    Call SaveValuesToFile(Me.FilePath)

                    'senden
                    If successFlag And Not MorePacketsNeeded Then
                        ' Sending waits for the first poll and for any open exchange; one queued
                        ' request goes out per pass.
                        If SendMessageBuffer.Count > 0 Then
                            Try
                                If Me.DebugFlag Then DebugString = "<-- Data Message send(1/" & SendMessageBuffer.Count & "): " & System.Text.Encoding.UTF8.GetString(SendMessageBuffer(0)).Replace(vbNullChar, vbNewLine) & vbNewLine & vbNewLine & DebugString
                                Dim bytes() As Byte
                                SyncLock (Me.SendBufferLock)
                                    ' Dequeue and write happen under the same lock SendMessage
                                    ' uses to enqueue.
                                    bytes = Me.GetBytes_Data(1, SendMessageBuffer.Dequeue)
                                    m_NetworkStream.Write(bytes, 0, bytes.Length)
                                End SyncLock
                                ' Blocks further sends until an incoming data message completes
                                ' and clears the flag, so requests go out one at a time; a DATA
                                ' ACK alone does not clear it.
                                MorePacketsNeeded = True
                            Catch ex As Exception
                                If Me.DebugFlag Then DebugString = "ex6.2: " & ex.ToString & vbNewLine & DebugString
                                errorCode.ErrorCode = 1016
                                RaiseEvent NewError(Me, errorCode)
                            End Try
                            If Me.DebugFlag Then DebugString = "--------------------------------------------------------" & vbNewLine & DebugString
                            ' Saved again because GetBytes_Data has increased RCT.
                            Call SaveValuesToFile(Me.FilePath)
                        End If
                    End If

                    'Poll Message control
                    If successFlag AndAlso LastPollMessage <> Nothing Then
                        ' Whole seconds since the last poll. Example: 35.7 s gives 35; with
                        ' PollIntervall 30 the state becomes 4 and NewError carries 4035.
                        Dim IDCheck As Integer = CInt(Math.Floor((Date.Now - Me.LastPollMessage).TotalSeconds))
                        ' lastError stops the same second count being reported on every 20 ms
                        ' pass; each new count is reported once.
                        If IDCheck > PollIntervall And Not (lastError = IDCheck) Then
                            lastError = IDCheck
                            Me.ServerState = 4
                            errorCode.ErrorCode = 4000 + IDCheck
                            RaiseEvent NewError(Me, errorCode)
                        End If
                    End If

                    ' Sleeps only when nothing is waiting, so back-to-back frames are read without
                    ' delay.
                    If Not m_NetworkStream.DataAvailable Then Thread.Sleep(20)
                Loop
            Catch ex As ThreadAbortException
            Catch ex As Exception
                If Me.DebugFlag Then DebugString = "ex6: " & ex.ToString & vbNewLine & DebugString
                errorCode.ErrorCode = 1017
                RaiseEvent NewError(Me, errorCode)
            Finally
                ' Runs on every exit path: state back to 1, stream and client closed with errors
                ' ignored, and the connection record cleared under the lock.
                Me.ServerState = 1
                Try
                    m_NetworkStream.Close()
                Catch
                Finally
                    m_NetworkStream = Nothing
                End Try
                Try
                    m_TCPClient.Close()
                Catch
                Finally
                    m_TCPClient = Nothing
                End Try
                If Me.activeConnection IsNot Nothing Then
                    SyncLock (Me.activeConnectionLock)
                        Me.activeConnection = Nothing
                    End SyncLock
                End If
                If Me.DebugFlag Then DebugString = "Client closed " & remote_ip & vbNewLine & DebugString
            End Try
        Catch ex As ThreadAbortException
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex7: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1018
            RaiseEvent NewError(Me, errorCode)
        End Try
        ' Resetting the flag as the very last step tells a waiting NewConnection that this handler
        ' has finished.
        beendenFlag = False
    End Sub

    ''' <summary>
    ''' Builds one XML request through flex for the chosen FleXCMessageTypes value and ID and queues
    ''' it; the handler sends it after the first poll. flex must exist, so StartServer has to run
    ''' first; failures raise 1019.
    ''' </summary>
    Public Sub SendMessage(Message As Integer, Optional ID As Integer = 0)
        Try
            Dim buffer() As Byte
            ' An unknown Message value leaves buffer as Nothing, which is logged and not queued.
            Select Case Message
                Case FleXCMessageTypes.Panel_Status
                    buffer = Me.flex.Get_Panel_Summary
                Case FleXCMessageTypes.Area_status
                    buffer = Me.flex.Get_Area_Status(ID)
                Case FleXCMessageTypes.Zone_Status
                    buffer = Me.flex.Get_Zone_Status(ID)
                Case FleXCMessageTypes.Door_Status
                    buffer = Me.flex.Get_Door_Status(ID)
                Case FleXCMessageTypes.Message_Groups_Status
                    buffer = Me.flex.Get_MG_Status(ID)
            End Select
            If buffer IsNot Nothing Then
                ' Same lock the handler holds while dequeuing and writing.
                SyncLock (Me.SendBufferLock)
                    SendMessageBuffer.Enqueue(buffer)
                    If Me.DebugFlag Then DebugString = "Add Message: " & Message & "/" & ID & vbNewLine & DebugString
                End SyncLock
            Else
                If Me.DebugFlag Then DebugString = "error_SendMessage Buffer empty " & vbNewLine & DebugString
            End If
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex_SendMessage: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1019
            RaiseEvent NewError(Me, errorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Serializes access to SendMessageBuffer between SendMessage and the handler.
    ''' </summary>
    Private SendBufferLock As New Object

    ''' <summary>
    ''' Replaces NUL chars with spaces and decodes &amp;gt; and the numeric entities for the German
    ''' umlauts and ß before XML deserialization; other entities pass through unchanged.
    ''' </summary>
    Private Function ReplaceSonderzeichenInXML(XML As String) As String
        XML = XML.Replace(Chr(0), " ")
        XML = XML.Replace("&gt;", ">")
        XML = XML.Replace("&#196;", "Ä")
        XML = XML.Replace("&#214;", "Ö")
        XML = XML.Replace("&#220;", "Ü")
        XML = XML.Replace("&#228;", "ä")
        XML = XML.Replace("&#246;", "ö")
        XML = XML.Replace("&#252;", "ü")
        XML = XML.Replace("&#223;", "ß")
        Return XML
    End Function

    ''' <summary>
    ''' Reads the key update body at offset 64: bytes 64..67 are the new key ID (big-endian) and
    ''' bytes 68..99 the new 32-byte key. The loop index runs 4..35, so encKeyBin(0) takes byte 68.
    ''' </summary>
    Private Sub Update_EncKey(DecryptedBytes() As Byte)
        Try
            Dim offset As Integer = 64

            For i As Integer = 4 To 35
                Me.encKeyBin(i - 4) = DecryptedBytes(i + offset)
            Next

            Me.EncryptionId = BitConverter.ToUInt32(Me.ChangeByteOrderIncoming(DecryptedBytes, offset, 4), 0)

        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex13: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1020
            RaiseEvent NewError(Me, errorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 64-byte reply to a connection establish: starts a new session ID and RCT counter,
    ''' echoes SPT, account code, identifier and all 8 random bytes, then hashes and encrypts.
    ''' Returns Nothing on failure, unlike the other builders.
    ''' </summary>
    Private Function GetBytes_ConnectionEstablishACK(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            ' Plain header: byte 0 is the fixed value 70, byte 1 echoes the peer's frame version,
            ' and bytes 2..3 give zero extra blocks, meaning a 64-byte frame.
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim rndBytes(7) As Byte
            Using Generator As New RNGCryptoServiceProvider
                Generator.GetBytes(rndBytes)
            End Using
            Dim SessionID As UInt32

            ' Session_ID falls in 2000000000..2000999998. Example: a random value of 5000000 gives
            ' 5000000 mod 999999 = 5, so 2000000005, written big-endian into bytes 4..7.
            SessionID = BitConverter.ToUInt32(rndBytes, 0) Mod 999999UI + 2000000000UI
            Me.Session_ID = SessionID
            Dim buffer() As Byte = BitConverter.GetBytes(SessionID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            ' The new RCT counter lies in 2000000..2999998 and comes from the second four random
            ' bytes.
            Me.RCTSequenceNo = 2000000UI + BitConverter.ToUInt32(rndBytes, 4) Mod 999999UI
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            ' Message ID 1 is Connection_Establish_ACK.
            DataArray(34) = 1
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            ' The hash field is still empty when hashed, matching ProcessEncryptedHeader, which
            ' zeroes it before checking.
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            ' Bytes 16..63 are encrypted with the session key; the plain header is copied in
            ' afterwards.
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            ' When the library reports a length other than 48 the header is not copied into
            ' encBytes.
            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1021
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reply to a reconnect (ID 3): keeps the current session ID and counters, echoes the first
    ''' four random bytes and clears bytes 40..43. On failure the unencrypted DataArray is returned.
    ''' </summary>
    Private Function GetBytes_ReConnectACK(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            ' Reuses the session ID issued by the establish ACK.
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 3
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            DataArray(40) = 0
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1022
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Poll acknowledgement (ID 33), built like the reconnect ACK from the current session ID and
    ''' counters.
    ''' </summary>
    Private Function GetBytes_PollACK(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 33
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            DataArray(40) = 0
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1023
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Event acknowledgement (ID 97), with the same layout as the poll ACK.
    ''' </summary>
    Private Function GetBytes_EventACK(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 97
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            DataArray(40) = 0
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1024
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Builds an outgoing DATA frame carrying an XML request: the body is padded to whole 16-byte
    ''' blocks, RCT is increased, and everything after the plain header, body included, is
    ''' encrypted.
    ''' </summary>
    Private Function GetBytes_Data(FrameVersion As Byte, DATA() As Byte) As Byte()
        Dim DataArray(63) As Byte
        ' Example: a 100-byte request is padded to 100 \ 16 * 16 + 16 = 112 bytes, so the frame is
        ' 64 + 112 = 176 bytes.
        If DATA.Length Mod 16 > 0 Then
            Dim newSize As Integer = DATA.Length \ 16 * 16 + 16
            If Me.DebugFlag Then DebugString = "changed Size DataArray = " & newSize & " (old: " & DATA.Length & ")" & vbNewLine & DebugString
            ReDim Preserve DATA(newSize - 1)
            ReDim DataArray(63 + DATA.Length)
        Else
            ReDim DataArray(63 + DATA.Length)
        End If

        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            ' Block count of the body, high part in byte 2 and low byte in byte 3: 112 bytes give
            ' 7, so 00 07, which ProcessNonEncryptedHeader decodes to 64 + 7 * 16.
            DataArray(2) = CByte((DATA.Length \ 16) >> 8)
            DataArray(3) = CByte((DATA.Length \ 16) And &HFF)
            If Me.DebugFlag Then DebugString = "Data Size: " & DataArray.Length & " (" & DataArray(3) & ")" & vbNewLine & DebugString

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            ' Each data frame uses the next RCT value; the handler saves the values right after
            ' sending.
            Me.RCTSequenceNo += 1
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)
            If Me.DebugFlag Then DebugString = "SPT: " & Me.SPTSequenceNo & ", RCT: " & Me.RCTSequenceNo & vbNewLine & DebugString

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 128
            DataArray(35) = 0

            ' Bytes 36..39 carry the padded body length, big-endian.
            Me.ChangeByteOrderOutgoingU32(DATA.Length).CopyTo(DataArray, 36)

            ' 1 marks the first packet, the same marker the handler checks on incoming data.
            DataArray(40) = 1
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0

            'XML Message --------------------------------------------------------------------------------------
            DATA.CopyTo(DataArray, 64)
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                ' Hash over the whole frame including the body, with the hash field still empty.
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(DataArray.Length - 1) As Byte, outLen%
            ' Everything after the 16-byte header is encrypted; for a 176-byte frame that is 160
            ' bytes.
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, DataArray.Length - 16, encBytes, 16, outLen)

            ' The header is copied in only when the full length was encrypted.
            If outLen = DataArray.Length - 16 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1025
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Data acknowledgement (ID 129); bytes 36..39 carry the byte count prepared by the handler and
    ''' bytes 40..43 are cleared.
    ''' </summary>
    Private Function GetBytes_DataACK(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 129
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            DataArray(40) = 0
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1026
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Acknowledges a key update (ID 65); the handler sends it under the old key.
    ''' </summary>
    Private Function GetBytes_UpdateEncryptionAck(FrameVersion As Byte, randomData() As Byte) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 65
            DataArray(35) = 0

            '[36..43] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            DataArray(40) = 0
            DataArray(41) = 0
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1027
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

    ''' <summary>
    ''' Negative acknowledgement (ID 255) with a 16-bit error code in bytes 40..41.
    ''' </summary>
    Private Function GetBytes_NACK(FrameVersion As Byte, randomData() As Byte, FlexCErrorCode As Short) As Byte()
        Dim DataArray(63) As Byte
        Try
            ' Header part - 16 Bytes
            DataArray(0) = 70
            DataArray(1) = FrameVersion
            DataArray(2) = 0
            DataArray(3) = 0

            Dim Generator As New Random
            Dim buffer() As Byte = BitConverter.GetBytes(Me.Session_ID)
            DataArray(4) = buffer(3)
            DataArray(5) = buffer(2)
            DataArray(6) = buffer(1)
            DataArray(7) = buffer(0)

            Me.ChangeByteOrderOutgoingU32(Me.SPTSequenceNo).CopyTo(DataArray, 16)
            Me.ChangeByteOrderOutgoingU32(Me.RCTSequenceNo).CopyTo(DataArray, 20)
            Me.ChangeByteOrderOutgoingU32(Me.SPTAccountCode).CopyTo(DataArray, 24)
            Me.ChangeByteOrderOutgoingU32(Me.RCTIdentifier).CopyTo(DataArray, 28)

            ' Sender Info - 8 Bytes
            DataArray(32) = 0
            DataArray(33) = 0
            DataArray(34) = 255
            DataArray(35) = 0

            '[36..39] Random data / extended message header
            randomData.CopyTo(DataArray, 36)
            '[40..41] Flex C Error code
            Dim errorCodeBytes() As Byte = BitConverter.GetBytes(FlexCErrorCode)
            ' BitConverter gives the code in host order; taking byte 1 then byte 0 writes it
            ' big-endian, so code 22 becomes 00 16.
            DataArray(40) = errorCodeBytes(1)
            DataArray(41) = errorCodeBytes(0)
            '[42..43] reserved
            DataArray(42) = 0
            DataArray(43) = 0
            '[44..63] Hash SHA1 value
            Dim Hash() As Byte
            Using mHash As SHA1 = SHA1.Create()
                Hash = mHash.ComputeHash(DataArray)
            End Using
            Hash.CopyTo(DataArray, 44)

            Dim iv(16) As Byte, encBytes(63) As Byte, outLen%
            FlexEncrypt.aes256_cbc_encrypt_message(Me.encKeyBin, iv, DataArray, 16, 64 - 16, encBytes, 16, outLen)

            If outLen = 48 Then
                For i As Integer = 0 To 15
                    encBytes(i) = DataArray(i)
                Next
            End If

            Return encBytes
        Catch ex As Exception
            If Me.DebugFlag Then DebugString = "ex12: " & ex.ToString & vbNewLine & DebugString
            errorCode.ErrorCode = 1026
            RaiseEvent NewError(Me, errorCode)
        End Try
        Return DataArray
    End Function

End Class

' Nachrichtentypen für SendMessage, Nummern wie in FleXML.Get_XML_CMD_String
Public Enum FleXCMessageTypes As Integer
    ''' <summary>
    ''' Values selected in SendMessage; each maps to one FleXML builder call, and Panel_Status
    ''' ignores the ID argument.
    ''' </summary>
    Panel_Status = 0
    Area_status = 1
    Zone_Status = 2
    Door_Status = 3
    Message_Groups_Status = 4
End Enum

''' <summary>
''' Aliases for the four ID-taking request types, keeping the same numbers; Panel_Status has no
''' entry.
''' </summary>
Public Enum REQUESTTYPE As Integer
    REQ_AREA_STATUS = FleXCMessageTypes.Area_status
    REQ_ZONE_STATUS = FleXCMessageTypes.Zone_Status
    REQ_DOOR_STATUS = FleXCMessageTypes.Door_Status
    REQ_MG_STATUS = FleXCMessageTypes.Message_Groups_Status
End Enum
