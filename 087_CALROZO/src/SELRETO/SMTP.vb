' Sends one email by speaking SMTP directly over a TcpClient stream. The sequence is an optional
' POP3 USER/PASS login, then the greeting, HELO or EHLO, optional AUTH LOGIN, MAIL FROM, RCPT TO
' for the To, CC and BCC lists, DATA with headers, body and base64 attachments, and finally QUIT.
' The public properties hold the settings, and Send reads them all in one pass, checking the
' three-digit reply code after most commands. SendMessage writes raw bytes and GetResponse polls
' for a reply until data arrives or Timeout seconds pass; both report problems through OnError and
' return an SMTPErrors code that Send passes back. Progress is reported through OnStatusChange and
' a transcript through OnResponse.
Imports System.Text
Imports System.Net.Sockets
Imports System.IO
Imports System.Globalization

Namespace SELRETO
Public Class SMTP

    ' events
    Event OnResponse(ByVal strResponse As String)
    ''' <summary>
    ''' Carries a readable text plus the matching code; it is raised before the failing code is
    ''' returned, and also for a recipient the server does not know, which does not stop the send.
    ''' </summary>
    Event OnError(ByVal strErrorMsg As String, ByVal e As SMTPErrors)
    ''' <summary>
    ''' During Send the stages come in this order: Connect, TO, CC, BCC, StartMessage, one
    ''' StartFileEncode/EndFileEncode pair per existing attachment, EndMessage, then Close on
    ''' success; the CC and BCC stages appear only when those lists are non-empty.
    ''' </summary>
    Event OnStatusChange(ByVal s As SMTPStatus)

    ''' <summary>
    ''' NoError is the zero member, so it is also the value an unassigned SMTPErrors variable or
    ''' function result holds.
    ''' </summary>
    Public Enum SMTPErrors
        NoError
        ErrorTimeOut
        ErrorSendMessage
        ErrorGetResponse
        ErrorInvalidResponse
        ErrorRecipientNotFound
        ErrorNoRecipients
        ErrorConnect
        ErrorReadingAttachment
        ErrorSSLAuthentication
    End Enum

    Public Enum SMTPStatus
        StatusConnect
        StatusTORecipients
        StatusCCRecipients
        StatusBCCRecipients
        StatusStartMessage
        StatusEndMessage
        StatusStartFileEncode
        StatusEndFileEncode
        StatusClose
    End Enum

    ' properties
    Private mvarServer As String
    ''' <summary>
    ''' Send overwrites this on every call, with 465 for SSL and 25 otherwise, so the value set
    ''' through Port does not reach the connection.
    ''' </summary>
    Private mvarPort As Integer = 25
    ''' <summary>
    ''' File paths to attach; Send empties the list after building a message that had any, so files
    ''' must be added again for the next message.
    ''' </summary>
    Private mvarAttachments As New Attachments
    ''' <summary>
    ''' May hold several addresses; both the RCPT TO commands and the To header split it on ',' if
    ''' present, otherwise on ';', otherwise on '|'.
    ''' </summary>
    Private mvarRecipient As String
    ''' <summary>
    ''' Used only for RCPT TO commands and never written as a header, so these addresses do not
    ''' appear in the message text.
    ''' </summary>
    Private mvarBCCRecipient As String
    ''' <summary>
    ''' Split like the To list for RCPT TO, but the CC header lines are split on '|' only.
    ''' </summary>
    Private mvarCCRecipient As String
    Private mvarFrom As String
    Private mvarFromName As String
    ''' <summary>
    ''' Number of seconds GetResponse waits for any reply bytes before it gives up with
    ''' ErrorTimeOut.
    ''' </summary>
    Private mvarTimeOut As Integer
    Private mvarSubject As String
    Private mvarMessageText As String
    Private mvarMessageHTML As String
    ''' <summary>
    ''' A non-empty value turns on AUTH LOGIN in ESMTP or SSL mode, and is also sent as the POP3
    ''' USER when the POP3 login runs.
    ''' </summary>
    Private mvarUsername As String = ""
    Private mvarPassword As String = ""
    ''' <summary>
    ''' When this is non-empty after trimming, a POP3 login runs before SMTP, unless ESMTP or SSL is
    ''' in use.
    ''' </summary>
    Private mvarPop3Server As String = ""
    Private mvarPop3Port As Integer = 110
    ''' <summary>
    ''' Selects EHLO and allows AUTH LOGIN instead of HELO, and it also skips the POP3 login.
    ''' </summary>
    Private mvarESMTP As Boolean = False

    Public Property ESMTP() As Boolean
        Get
            Return mvarESMTP
        End Get
        Set(ByVal Value As Boolean)
            mvarESMTP = Value
        End Set
    End Property
    Public Property MessageText() As String
        Get
            Return mvarMessageText
        End Get
        Set(ByVal Value As String)
            mvarMessageText = Value
        End Set
    End Property
    Public Property MessageHTML() As String
        Get
            Return mvarMessageHTML
        End Get
        Set(ByVal Value As String)
            mvarMessageHTML = Value
        End Set
    End Property
    Public Property Subject() As String
        Get
            Return mvarSubject
        End Get
        Set(ByVal Value As String)
            mvarSubject = Value
        End Set
    End Property
    Public Property Timeout() As Integer
        Get
            Return mvarTimeOut
        End Get
        Set(ByVal Value As Integer)
            mvarTimeOut = Value
        End Set
    End Property
    Public Property Pop3ServerAdress() As String
        Get
            Return mvarPop3Server
        End Get
        Set(ByVal Value As String)
            mvarPop3Server = Value
        End Set
    End Property
    ''' <summary>
    ''' Used for MAIL FROM, Reply-To and From; a value containing both '&lt;' and '&gt;' goes into
    ''' MAIL FROM as it stands, and any other value is wrapped in angle brackets there.
    ''' </summary>
    Public Property From() As String
        Get
            Return mvarFrom
        End Get
        Set(ByVal Value As String)
            mvarFrom = Value
        End Set
    End Property
    Public Property FromName() As String
        Get
            Return mvarFromName
        End Get
        Set(ByVal Value As String)
            mvarFromName = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return mvarUsername
        End Get
        Set(ByVal Value As String)
            mvarUsername = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return mvarPassword
        End Get
        Set(ByVal Value As String)
            mvarPassword = Value
        End Set
    End Property
    Public Property Recipient() As String
        Get
            Return mvarRecipient
        End Get
        Set(ByVal Value As String)
            mvarRecipient = Value
        End Set
    End Property
    Public Property CCRecipient() As String
        Get
            Return mvarCCRecipient
        End Get
        Set(ByVal Value As String)
            mvarCCRecipient = Value
        End Set
    End Property
    Public Property BCCRecipient() As String
        Get
            Return mvarBCCRecipient
        End Get
        Set(ByVal Value As String)
            mvarBCCRecipient = Value
        End Set
    End Property
    ''' <summary>
    ''' AddAttachment, Clear and RemoveAttachment all go through the field, so replacing the
    ''' collection here changes what they act on.
    ''' </summary>
    Public Property Attachments() As Attachments
        Get
            Return mvarAttachments
        End Get
        Set(ByVal Value As Attachments)
            mvarAttachments = Value
        End Set
    End Property
    Public Sub AddAttachment(ByVal FileName As String)
        mvarAttachments.AddAttachment(FileName)
    End Sub
    ''' <summary>
    ''' Empties only the attachment list; addresses, subject and body stay set for the next Send.
    ''' </summary>
    Public Sub Clear()
        mvarAttachments.Clear()
    End Sub
    Public Sub RemoveAttachment(ByVal FileName As String)
        mvarAttachments.RemovemAttachment(FileName)
    End Sub
    Public Property Server() As String
        Get
            Return mvarServer
        End Get
        Set(ByVal Value As String)
            mvarServer = Value
        End Set
    End Property
    ''' <summary>
    ''' Any value set here is replaced at the start of Send by the port chosen from its SSL flag.
    ''' </summary>
    Public Property Port() As Integer
        Get
            Return mvarPort
        End Get
        Set(ByVal Value As Integer)
            mvarPort = Value
        End Set
    End Property
    Public Property Pop3Port() As Integer
        Get
            Return mvarPop3Port
        End Get
        Set(ByVal Value As Integer)
            mvarPop3Port = Value
        End Set
    End Property

    'default constructor
    Public Sub New()
        ' Timeout starts at 30 seconds, the port at 25, and both bodies as empty strings rather
        ' than Nothing.
        mvarServer = ""
        mvarTimeOut = 30
        mvarPort = 25
        mvarMessageText = ""
        mvarMessageHTML = ""
    End Sub


    ' Send Message - loops though the attachments and sends attachments one by one
    Public Function Send(ByVal myUseSSL As Boolean) As SMTPErrors


        ' Becomes True only when the server answers 250 to the end of the data; that flag decides
        ' the final return after QUIT.
        Dim bResult As Boolean = False
        'normally there would be some SmtpError checking
        'in production you would make sure that port, server, etc. was entered, validated and checked 
        'before allowing it to proceed

        Try

            ' The SSL flag alone picks the port, replacing whatever Port held before.
            If myUseSSL = True Then
                Me.Port = 465
            Else
                Me.Port = 25
            End If
            Dim strResponse As String = String.Empty
            Dim e As SMTPErrors
            Dim message As String

            ' Normalised to a trimmed, non-null string so the Length test below can run on it.
            If Me.Pop3ServerAdress Is Nothing Then Me.Pop3ServerAdress = ""
            Me.Pop3ServerAdress = Me.Pop3ServerAdress.Trim

            'When sending try to connect to the Pop3 Server (not if esmtp is true) first
            If Me.Pop3ServerAdress.Length > 0 And (Not Me.ESMTP) And (Not myUseSSL) Then
                ' The POP3 login runs only with a POP3 server set, ESMTP off and SSL off. It sends
                ' USER and then PASS, needs '+OK' somewhere in each reply, and closes its
                ' connection before the SMTP connection opens.
                Dim cPop3Client As TcpClient
                Dim cPop3Stream As NetworkStream
                Try
                    ' A failed connect raises OnError and returns ErrorConnect at once; nothing
                    ' else has been opened yet.
                    cPop3Client = New TcpClient(Me.mvarPop3Server, Me.Pop3Port)
                Catch ex As Exception
                    RaiseEvent OnError("Error Connecting POP3 To " & Me.mvarPop3Server, SMTPErrors.ErrorConnect)
                    Return SMTPErrors.ErrorConnect
                End Try

                Try
                    cPop3Stream = cPop3Client.GetStream()
                Catch ex As Exception
                    RaiseEvent OnError("Error Connecting To " & Me.mvarPop3Server, SMTPErrors.ErrorConnect)
                    Return SMTPErrors.ErrorConnect
                End Try
                ' On any failed step both POP3 objects are closed before the function exits with
                ' the code.
                message = "USER " & Me.mvarUsername & vbCrLf
                e = SendMessage(Encoding.ASCII.GetBytes(message), cPop3Stream)

                If e = SMTPErrors.NoError Then
                    e = GetResponse(strResponse, cPop3Stream)
                    If e = SMTPErrors.NoError Then
                        ' InStr is 1-based and yields 0 when the text is absent, so 0 means no
                        ' '+OK' anywhere in the reply.
                        If InStr(strResponse, "+OK") = 0 Then
                            RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                            Send = SMTPErrors.ErrorInvalidResponse
                            cPop3Stream.Close()
                            cPop3Client.Close()
                            Exit Function
                        End If
                    Else
                        Send = e
                        cPop3Stream.Close()
                        cPop3Client.Close()
                        Exit Function
                    End If
                Else
                    Send = e
                    cPop3Stream.Close()
                    cPop3Client.Close()
                    Exit Function
                End If

                message = "PASS " & Me.mvarPassword & vbCrLf
                e = SendMessage(Encoding.ASCII.GetBytes(message), cPop3Stream)

                If e = SMTPErrors.NoError Then
                    e = GetResponse(strResponse, cPop3Stream)
                    If e = SMTPErrors.NoError Then
                        If InStr(strResponse, "+OK") = 0 Then
                            RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                            Send = SMTPErrors.ErrorInvalidResponse
                            cPop3Stream.Close()
                            cPop3Client.Close()
                            Exit Function
                        End If
                    Else
                        Send = e
                        cPop3Stream.Close()
                        cPop3Client.Close()
                        Exit Function
                    End If
                Else
                    Send = e
                    cPop3Stream.Close()
                    cPop3Client.Close()
                    Exit Function
                End If

                cPop3Stream.Close()
                cPop3Client.Close()
            Else
                ' Skipping POP3 is a normal path, so it is reported through OnResponse rather than
                ' OnError.
                RaiseEvent OnResponse("without pop3 connection..")
            End If

            Dim TCPipClient As TcpClient

            Try
                ' Opening the SMTP connection uses the server name and the port chosen above; a
                ' failure returns ErrorConnect before any stream exists.
                TCPipClient = New TcpClient(Me.mvarServer, Me.Port)

            Catch ex As Exception
                RaiseEvent OnError("Error Connecting To " & Me.mvarServer, SMTPErrors.ErrorConnect)
                Return SMTPErrors.ErrorConnect
            End Try

            Dim theClientStream As NetworkStream
            ' Without SSL the plain network stream carries the whole session.
            If myUseSSL = False Then
                Try

                    theClientStream = TCPipClient.GetStream()
                Catch ex As Exception
                    RaiseEvent OnError("Error Connecting To " & Me.mvarServer, SMTPErrors.ErrorConnect)
                    Return SMTPErrors.ErrorConnect
                End Try
            Else

            End If


            'wait for the response
            If myUseSSL = False Then
                ' The first read is the server greeting, which must start with 220.
                e = GetResponse(strResponse, theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                ' Substring(0, 3) takes the three-digit reply code, and every code check below
                ' compares it the same way.
                If Not strResponse.Substring(0, 3) = "220" Then
                    RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                    Send = SMTPErrors.ErrorInvalidResponse
                    ' Every failure after connecting jumps to CloseConnection with Send already
                    ' set, so the stream and client are always closed on those paths.
                    GoTo CloseConnection
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If

            'says helo and waits for response
            RaiseEvent OnStatusChange(SMTPStatus.StatusConnect)

            ' EHLO is used with ESMTP or SSL and HELO otherwise; the value of Server is sent as
            ' the greeting argument.
            If ((Me.ESMTP) Or (myUseSSL)) Then
                message = "EHLO " & Me.mvarServer & vbCrLf
            Else
                message = "HELO " & Me.mvarServer & vbCrLf
            End If

            ' Outgoing lines go to OnResponse with an '->' prefix, so listeners can tell them
            ' apart from server replies.
            RaiseEvent OnResponse("-> " & message)


            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                If myUseSSL = False Then
                    e = GetResponse(strResponse, theClientStream)
                Else

                End If

                If e = SMTPErrors.NoError Then
                    If Not strResponse.Substring(0, 3) = "250" Then
                        RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                        Send = SMTPErrors.ErrorInvalidResponse
                        GoTo CloseConnection
                    End If
                Else
                    Send = e
                    GoTo CloseConnection
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If



            'send
            'Mail-To-Parameters

            If ((ESMTP) OrElse (myUseSSL)) Then
                ' AUTH LOGIN runs only in ESMTP or SSL mode and only with a user name set; without
                ' one the session goes straight to MAIL FROM.
                If Not Me.mvarUsername = "" Then
                    ' The pauses around the AUTH exchange give the server time to finish writing,
                    ' because GetResponse takes whatever one Read returns.
                    System.Threading.Thread.Sleep(500)
                    message = "AUTH LOGIN" & vbCrLf

                    If myUseSSL = False Then
                        e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
                    Else

                    End If

                    System.Threading.Thread.Sleep(100)
                    If e = SMTPErrors.NoError Then
                        If myUseSSL = False Then
                            e = GetResponse(strResponse, theClientStream)
                        Else

                        End If

                        If e = SMTPErrors.NoError Then
                            ' A reply containing 250 is accepted as well as 334, since one Read
                            ' can return leftover lines of the multi-line EHLO reply; anything
                            ' without either code fails.
                            If InStr(strResponse, "250") > 0 Then
                                strResponse = ""
                            ElseIf InStr(strResponse, "334") = 0 Then
                                RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                                Send = SMTPErrors.ErrorInvalidResponse
                                GoTo CloseConnection
                            End If
                        Else
                            Send = e
                            GoTo CloseConnection
                        End If
                    Else
                        Send = e
                        GoTo CloseConnection
                    End If

                    ' The user name and password bytes come from Encoding.Default, so their Base64
                    ' form depends on the platform's default encoding.
                    Dim enc As System.Text.Encoding = System.Text.Encoding.Default

                    ' The Base64 user name answers the server's first 334 prompt, and the reply
                    ' must again hold 334 or 250.
                    message = Convert.ToBase64String(enc.GetBytes(Me.mvarUsername), 0, enc.GetByteCount(Me.mvarUsername)) & vbCrLf
                    RaiseEvent OnResponse("-> " & message)

                    If myUseSSL = False Then
                        e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
                    Else

                    End If

                    System.Threading.Thread.Sleep(100)
                    If e = SMTPErrors.NoError Then
                        If myUseSSL = False Then
                            e = GetResponse(strResponse, theClientStream)
                        Else

                        End If

                        If e = SMTPErrors.NoError Then
                            If InStr(strResponse, "250") > 0 Then
                                strResponse = ""
                            ElseIf InStr(strResponse, "334") = 0 Then
                                RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                                Send = SMTPErrors.ErrorInvalidResponse
                                GoTo CloseConnection
                            End If
                        Else
                            Send = e
                            GoTo CloseConnection
                        End If
                    Else
                        Send = e
                        GoTo CloseConnection
                    End If

                    ' The password is encoded the same way, but the transcript shows asterisks in
                    ' its place.
                    message = Convert.ToBase64String(enc.GetBytes(Me.mvarPassword), 0, enc.GetByteCount(Me.mvarPassword)) & vbCrLf
                    RaiseEvent OnResponse("-> ********" & vbCrLf)

                    If myUseSSL = False Then
                        e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
                    Else

                    End If

                    System.Threading.Thread.Sleep(100)
                    If e = SMTPErrors.NoError Then
                        If myUseSSL = False Then
                            e = GetResponse(strResponse, theClientStream)
                        Else

                        End If

                        If e = SMTPErrors.NoError Then
                            If InStr(strResponse, "250") > 0 Then
                                strResponse = ""
                            ElseIf InStr(strResponse, "235") = 0 Then
                                RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                                Send = SMTPErrors.ErrorInvalidResponse
                                GoTo CloseConnection
                            End If
                        Else
                            Send = e
                            GoTo CloseConnection
                        End If
                    Else
                        Send = e
                        GoTo CloseConnection
                    End If
                End If
            End If

            ' A From value without both brackets is wrapped in them, so a bare mailbox becomes
            ' 'MAIL FROM:<mailbox>'; a value that already has them is sent after the colon
            ' unchanged.
            If Not (InStr(1, mvarFrom, "<") > 0 AndAlso InStr(1, mvarFrom, ">") > 0) Then
                message = "MAIL FROM:<" & HeaderValue(mvarFrom) & ">" & vbCrLf

            Else
                message = "MAIL FROM:" & HeaderValue(mvarFrom) & vbCrLf

            End If

            RaiseEvent OnResponse("-> " & message)


            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                If myUseSSL = False Then
                    e = GetResponse(strResponse, theClientStream)
                Else

                End If

                If e = SMTPErrors.NoError Then
                    If Not strResponse.Substring(0, 3) = "250" Then
                        RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                        Send = SMTPErrors.ErrorInvalidResponse
                        GoTo CloseConnection
                    End If
                Else
                    Send = e
                    GoTo CloseConnection
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If


            RaiseEvent OnStatusChange(SMTPStatus.StatusTORecipients)


            'Send Recipients
            If myUseSSL = False Then
                ' One RCPT TO is sent per To address; any code other than NoError from
                ' SendToRecipients ends the session.
                e = SendToRecipients(mvarRecipient, theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e 'returns mvarerror if send to recips failed
                GoTo CloseConnection
            End If


            'add CC - recipients
            If Not mvarCCRecipient Is Nothing Then
                ' An empty or Nothing CC list skips both the status event and the RCPT commands.
                If mvarCCRecipient.Length > 0 Then
                    RaiseEvent OnStatusChange(SMTPStatus.StatusCCRecipients)
                    If myUseSSL = False Then
                        e = SendToRecipients(mvarCCRecipient, theClientStream)
                    Else

                    End If

                    If Not e = SMTPErrors.NoError Then
                        Send = e 'returns mvarerror if send to recips failed
                        GoTo CloseConnection
                    End If
                End If

            End If


            'add BCC - recipients
            If Not mvarBCCRecipient Is Nothing Then
                ' The BCC addresses get RCPT TO commands here, and only here.
                If mvarBCCRecipient.Length > 0 Then
                    RaiseEvent OnStatusChange(SMTPStatus.StatusBCCRecipients)
                    If myUseSSL = False Then
                        e = SendToRecipients(mvarBCCRecipient, theClientStream)
                    Else

                    End If

                    If Not e = SMTPErrors.NoError Then
                        Send = e 'returns mvarerror if send to recips failed
                        GoTo CloseConnection
                    End If
                End If
            End If

            'Send DATA
            RaiseEvent OnStatusChange(SMTPStatus.StatusStartMessage)

            ' DATA must be answered with 354 before any header or body line is written.
            message = "DATA" & vbCrLf

            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                If myUseSSL = False Then
                    e = GetResponse(strResponse, theClientStream)
                Else

                End If

                If e = SMTPErrors.NoError Then
                    If Not strResponse.Substring(0, 3) = "354" Then
                        RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                        Send = SMTPErrors.ErrorInvalidResponse
                        GoTo CloseConnection
                    End If
                Else
                    Send = e
                    GoTo CloseConnection
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If


            'Send message
            Dim strTemp As String = "Date: "

            ' The en-US culture gives English day and month names whatever the machine's culture
            ' is; the first three letters form the abbreviations, so Wednesday becomes Wed.
            Dim Lan As String = "en-US"
            Dim MyCI As New CultureInfo(Lan)
            Dim MyDTFI As DateTimeFormatInfo = MyCI.DateTimeFormat

            strTemp = strTemp & Left(MyDTFI.GetDayName(Now.DayOfWeek), 3)
            strTemp = strTemp & ", " & Now.Day.ToString
            strTemp = strTemp & " " & Left(MyDTFI.GetMonthName(Now.Month), 3)
            ' The resulting header has the form 'Date: ddd, d MMM yyyy HH:mm:ss +0000', with the
            ' day of the month not padded.
            strTemp = strTemp & " " & Format(Now.Year, "0000") & " "
            Dim fi As Integer = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now).Hours * 100
            ' The clock time is converted to UTC, so it matches the fixed +0000 offset written
            ' after it.
            strTemp &= TimeZone.CurrentTimeZone.ToUniversalTime(DateTime.Now).ToString("HH:mm:ss +0000 ") + vbCrLf

            ' Header lines are written one at a time without reading replies; the server answers
            ' only after the final dot.
            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e 'returns mvarerror if send to recips failed
                GoTo CloseConnection
            End If

            'Tos, Ccs, Bccs
            'sends to tos
            Dim s As String

            If Not mvarRecipient Is Nothing Then
                If mvarRecipient.Trim.Length > 0 Then
                    ' Same separator order as SendToRecipients, with ',' winning over ';' and ';'
                    ' over '|'. For 'a;b,c' the pieces are 'a;b' and 'c', and each piece becomes
                    ' its own TO header line.
                    Dim sArray() As String = Split(mvarRecipient, "|")
                    If InStr(mvarRecipient, "|") > 0 Then
                        sArray = Split(mvarRecipient, "|")
                    End If
                    If InStr(mvarRecipient, ";") > 0 Then
                        sArray = Split(mvarRecipient, ";")
                    End If
                    If InStr(mvarRecipient, ",") > 0 Then
                        sArray = Split(mvarRecipient, ",")
                    End If

                    If sArray.Length > 0 Then
                        For Each s In sArray
                            strTemp = "TO: " & HeaderValue(s) & vbCrLf
                            If myUseSSL = False Then
                                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
                            Else

                            End If

                            If Not e = SMTPErrors.NoError Then
                                Send = e 'returns mvarerror if send to recips failed
                                GoTo CloseConnection
                            End If
                        Next
                    End If

                End If

            End If
            'sends to CC's
            If Not mvarCCRecipient Is Nothing Then
                If mvarCCRecipient.Trim.Length > 0 Then
                    ' CC header lines are split on '|' only, so a list joined with ';' or ','
                    ' becomes a single CC line.
                    Dim sArray() As String = Split(mvarCCRecipient, "|")

                    If sArray.Length > 0 Then
                        For Each s In sArray
                            strTemp = "CC: " & HeaderValue(s) & vbCrLf
                            If myUseSSL = False Then
                                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
                            Else

                            End If

                            If Not e = SMTPErrors.NoError Then
                                Send = e 'returns mvarerror if send to ccs failed
                                GoTo CloseConnection
                            End If
                        Next
                    End If
                End If

            End If

            ' Reply-To and From both carry the From value with CR and LF removed.
            strTemp = "Reply-To: " & HeaderValue(mvarFrom) & vbCrLf
            RaiseEvent OnResponse("->" & strTemp)

            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e
                GoTo CloseConnection
            End If

            ' HeaderValue strips CR and LF, so a subject cannot end the header early or add extra
            ' header lines.
            strTemp = "Subject: " & HeaderValue(mvarSubject) & vbCrLf
            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e
                GoTo CloseConnection
            End If

            'send from

            strTemp = "From: " & HeaderValue(mvarFrom) & vbCrLf
            RaiseEvent OnResponse("->" & strTemp)

            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e
                GoTo CloseConnection
            End If

            'start the message
            strTemp = ""
            ' With attachments the message becomes multipart/mixed with the fixed boundary
            ' #FILE_BOUNDARY#, and the text body is its first part.
            If mvarAttachments.Count > 0 Then
                strTemp = strTemp & "Content-type: multipart/mixed;"
                strTemp = strTemp & "boundary = ""#FILE_BOUNDARY#""" & vbCrLf
            End If
            If mvarAttachments.Count > 0 Then
                strTemp = strTemp & vbCrLf & "--#FILE_BOUNDARY#" & vbCrLf
            End If

            'body part

            strTemp = strTemp & "Content-Type: text/plain; charset=us-ascii" & vbCrLf
            strTemp = strTemp & "Content-Transfer-Encoding: quoted-printable" & vbCrLf

            'body
            strTemp = strTemp & vbCrLf & StuffDots(mvarMessageText) & vbCrLf

            If mvarAttachments.Count > 0 Then
                For Each a As String In mvarAttachments
                    ' Paths that do not exist are skipped with no event or error; each existing
                    ' one becomes a base64 part labelled with its file name.
                    If File.Exists(a) Then
                        RaiseEvent OnStatusChange(SMTPStatus.StatusStartFileEncode)
                        strTemp = strTemp & vbCrLf & vbCrLf & "--#FILE_BOUNDARY#" & vbCrLf
                        strTemp = strTemp & "Content-Type: application/octet-stream; name=" & Path.GetFileName(a.ToString) & vbCrLf
                        strTemp = strTemp & "Content-Transfer-Encoding: base64" & vbCrLf
                        strTemp = strTemp & "Content-Disposition: attachment; filename=" & Path.GetFileName(a.ToString) & vbCrLf & vbCrLf
                        ' ConvertToBase64 returns an empty string when reading fails, so the part
                        ' headers are still sent but with no content.
                        strTemp = strTemp & ConvertToBase64(a)
                        RaiseEvent OnStatusChange(SMTPStatus.StatusEndFileEncode)
                    End If
                Next

                strTemp = strTemp & vbCrLf & "--#FILE_BOUNDARY#--" & vbCrLf
                ' The list is cleared once it has been used, so a second Send without re-adding
                ' files carries no attachments.
                mvarAttachments.Clear()
            End If

            'end the message with a full stop
            strTemp = strTemp & vbCrLf & "." & vbCrLf


            ' The content headers, body, attachments and the closing line holding only a dot go
            ' out in one write; Encoding.ASCII turns any character above 127 into '?'.
            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(strTemp), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e
                GoTo CloseConnection
            End If

            RaiseEvent OnStatusChange(SMTPStatus.StatusEndMessage)

            ' The reply to the closing dot is the server's verdict on the message, and it must be
            ' 250.
            If myUseSSL = False Then
                e = GetResponse(strResponse, theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                If Not strResponse.Substring(0, 3) = "250" Then
                    RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                    Send = SMTPErrors.ErrorInvalidResponse
                    GoTo CloseConnection
                Else
                    bResult = True
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If


            'all done, close the connection
            message = "QUIT" & vbCrLf
            ' QUIT must be answered with 221; if it is not, ErrorInvalidResponse is returned even
            ' though the message was accepted before.
            RaiseEvent OnResponse("->" & message)

            If myUseSSL = False Then
                e = SendMessage(Encoding.ASCII.GetBytes(message), theClientStream)
            Else

            End If

            If Not e = SMTPErrors.NoError Then
                Send = e
                GoTo CloseConnection
            End If


            If myUseSSL = False Then
                e = GetResponse(strResponse, theClientStream)
            Else

            End If

            If e = SMTPErrors.NoError Then
                If Not strResponse.Substring(0, 3) = "221" Then
                    RaiseEvent OnError("Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                    Send = SMTPErrors.ErrorInvalidResponse
                    GoTo CloseConnection
                End If
            Else
                Send = e
                GoTo CloseConnection
            End If
            RaiseEvent OnStatusChange(SMTPStatus.StatusClose)
            If bResult Then
                Send = SMTPErrors.NoError
            Else
                Send = SMTPErrors.ErrorInvalidResponse
            End If

' Reached by falling through after QUIT or by any GoTo; it closes the stream first and then the
' client.
CloseConnection:
            If myUseSSL = False Then
                theClientStream.Close()
            Else

            End If
            TCPipClient.Close()

        Catch ex As Exception
            ' Any exception leaves the Try here, and the function returns the value last assigned
            ' to Send, or NoError if nothing was assigned.
            Exit Try
        End Try

    End Function

    Private Function GetEmailDateTime() As String

        Dim strTemp As String = ""

        Dim Lan As String = "en-US"
        Dim MyCI As New CultureInfo(Lan)
        Dim MyDTFI As DateTimeFormatInfo = MyCI.DateTimeFormat
        strTemp = MyDTFI.GetDayName(Now.DayOfWeek)

    End Function

    ''' <summary>
    ''' Writes the whole buffer in one call; any exception is turned into ErrorSendMessage after an
    ''' OnError event, so callers only have to check the returned code.
    ''' </summary>
    Private Function SendMessage(ByVal bSendData() As Byte, ByVal ThisStream As NetworkStream) As SMTPErrors

        'write the data
        Dim Count As Integer = 0

        Try
            ThisStream.Write(bSendData, 0, bSendData.Length)
            Return SMTPErrors.NoError

        Catch e As Exception
            RaiseEvent OnError("Error Writing Data :" & e.Message, SMTPErrors.ErrorSendMessage)
            Return SMTPErrors.ErrorSendMessage
        End Try

    End Function

    ''' <summary>
    ''' Polls DataAvailable in a tight loop until bytes arrive or more than mvarTimeOut seconds
    ''' pass. It then does a single Read into a 2049-byte buffer (bounds 0 to 2048) and decodes what
    ''' arrived as ASCII into strResponse. It returns only what had arrived at that moment.
    ''' </summary>
    Private Function GetResponse(ByRef strResponse As String, ByVal ThisStream As NetworkStream) As SMTPErrors
        Dim bReadData(2048) As Byte
        ' The start time is taken as seconds since midnight, and the elapsed time in the loop is
        ' measured against it.
        Dim datatime As Double = System.DateTime.Now.TimeOfDay.TotalSeconds

        ' 'wait for the response
        Dim elapsed As Double
        Dim intAvailable As Integer

        Try
            Do While Not ThisStream.DataAvailable
                elapsed = System.DateTime.Now.TimeOfDay.TotalSeconds - datatime
                If elapsed > mvarTimeOut Then
                    RaiseEvent OnError("Timeout waiting for data ", SMTPErrors.ErrorTimeOut)
                    Return SMTPErrors.ErrorTimeOut
                End If
            Loop

            If ThisStream.DataAvailable Then
                intAvailable = ThisStream.Read(bReadData, 0, bReadData.Length)
                strResponse = Encoding.ASCII.GetString(bReadData, 0, intAvailable)
                RaiseEvent OnResponse(strResponse)
                Return SMTPErrors.NoError
            Else
                RaiseEvent OnError("No Data to read", SMTPErrors.ErrorGetResponse)
                Return SMTPErrors.ErrorGetResponse
            End If

        Catch e As Exception
            RaiseEvent OnError("Error Reading Data :" & e.Message, SMTPErrors.ErrorGetResponse)
            Return SMTPErrors.ErrorGetResponse
        End Try

    End Function

    ''' <summary>
    ''' Splits the list and sends one RCPT TO per address, reading a reply after each. 250
    ''' continues; 550 is reported through OnError as ErrorRecipientNotFound and the loop still goes
    ''' on; any other code returns ErrorInvalidResponse at once. When the loop completes, the
    ''' function ends without a Return and yields the default SMTPErrors value, NoError.
    ''' </summary>
    Private Function SendToRecipients(ByRef sRecip As String, ByVal ThisStream As NetworkStream) As SMTPErrors

        Dim strResponse As String = String.Empty
        ' The separators are tried in order, and each later match replaces the earlier split, so
        ' ',' beats ';' and ';' beats '|'. For 'a|b;c' the pieces are 'a|b' and 'c'.
        Dim sArray() As String = Split(sRecip, "|")
        If InStr(sRecip, "|") > 0 Then
            sArray = Split(sRecip, "|")
        End If
        If InStr(sRecip, ";") > 0 Then
            sArray = Split(sRecip, ";")
        End If
        If InStr(sRecip, ",") > 0 Then
            sArray = Split(sRecip, ",")
        End If

        If sArray.Length = 0 Then Return SMTPErrors.NoError
        Dim s As String
        Dim strTemp As String

        For Each s In sArray
            Dim addr As String = HeaderValue(s)
            ' With brackets, only the part from '<' to '>' is kept. For 'Name <box>' the '<' is at
            ' 6 and the '>' at 10, so Mid takes 5 characters, '<box>'.
            Dim form_bracket As Integer = InStr(1, addr, "<")
            Dim to_bracket As Integer = InStr(1, addr, ">")
            If form_bracket > 0 AndAlso to_bracket > 0 Then
                strTemp = "RCPT TO:" & Mid(addr, form_bracket, to_bracket - form_bracket + 1) & vbCrLf
            Else
                strTemp = "RCPT TO:<" & addr & ">" & vbCrLf ' takes care of address <a@b.com> format the TO
            End If

            RaiseEvent OnResponse("->" & strTemp)

            SendMessage(Encoding.ASCII.GetBytes(strTemp), ThisStream)

            Dim e As SMTPErrors = GetResponse(strResponse, ThisStream)

            If e = SMTPErrors.NoError Then


                Select Case strResponse.Substring(0, 3)
                    Case "250"
                    Case "550" 'mail address not found
                        RaiseEvent OnError("Removed Address (Not Found): " & strResponse, SMTPErrors.ErrorRecipientNotFound)
                    Case Else
                        RaiseEvent OnError("RCPT TO Error: " & strResponse, SMTPErrors.ErrorInvalidResponse)
                        Return SMTPErrors.ErrorInvalidResponse
                End Select
            Else
                Return e
            End If
        Next s 'Recipient
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, encodes it as Base64, and inserts CRLF every 73 positions
    ''' of the growing string. Because each insert adds two characters, the first line holds 73
    ''' Base64 characters and each later line holds 71. A failure raises ErrorReadingAttachment and
    ''' returns an empty string.
    ''' </summary>
    Private Function ConvertToBase64(ByVal strFile As String) As String
        'encodes the attachement into Base64 and adds line feeds and carriage returns.


        Try
            Dim fs As FileStream = File.OpenRead(strFile)
            ' The upper bound is Length - 1, so the array holds exactly Length bytes; CInt limits
            ' the file size to the Integer range.
            Dim bBinaryData(CInt(fs.Length) - 1) As Byte
            fs.Read(bBinaryData, 0, CInt(fs.Length))
            fs.Close()
            Dim sResult As StringBuilder = New StringBuilder(Convert.ToBase64String(bBinaryData, 0, bBinaryData.Length))
            Dim lnFold As Integer
            lnFold = 73
            ' For a 200-character result, a break goes in after 73 (length 202), then at 146
            ' (length 204), and 219 is past the end, so the lines hold 73, 71 and 56 characters.
            Do While lnFold < sResult.Length
                'expand to base64 line length
                sResult.Insert(lnFold, vbCrLf)
                lnFold = lnFold + 73
            Loop
            Return sResult.ToString

        Catch ex As Exception
            RaiseEvent OnError("Error Converting " & strFile & " to Base64: " & ex.Message, SMTPErrors.ErrorReadingAttachment)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Removes every CR and LF, so a value cannot break into a new header line or an extra SMTP
    ''' command; Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function HeaderValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace(vbCr, "").Replace(vbLf, "")
    End Function

    ''' <summary>
    ''' Doubles a dot at the start of the text and after every LF, so a body line holding a lone '.'
    ''' is not taken by the server as the end of DATA. For '.a', LF, '.b' the result is '..a', LF,
    ''' '..b'.
    ''' </summary>
    Private Shared Function StuffDots(ByVal value As String) As String
        If value Is Nothing Then Return value
        If value.StartsWith(".") Then value = "." & value
        Return value.Replace(vbLf & ".", vbLf & "..")
    End Function

    ''' <summary>
    ''' Encodes the ASCII bytes of Value, so characters above 127 become '?' before encoding; the
    ''' AUTH step in Send uses Encoding.Default instead.
    ''' </summary>
    Public Function GetBase64String(ByVal Value As String) As String
        Dim sRet As String = ""

        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(Value)
        sRet = Convert.ToBase64String(bytes)

        Return sRet
    End Function


End Class
End Namespace
