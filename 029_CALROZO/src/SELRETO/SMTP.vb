Imports System.IO
Imports System.Text
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Globalization

Namespace SELRETO
Partial Public Class SMTP ' v1.63 d
    Dim mvarServer As String
    Dim mvarPort As Integer = 25
    Dim mvarAttachments As Attachments
    Dim mvarRecipient As String
    Dim mvarBCCRecipient As String
    Dim mvarCCRecipient As String
    Dim mvarFrom As String
    Dim mvarFromName As String
    Dim mvarTimeOut As Integer = 30
    Dim mvarSubject As String
    Dim mvarMessageText As String
    Dim mvarMessageHTML As String
    Dim mvarUsername As String
    Dim mvarPassword As String
    Dim mvarPop3Server As String
    Dim mvarPop3Port As Integer
    Dim mvarESMTP As Boolean
    Private Shared certificateErrors As New Hashtable
    Event OnResponse(ByVal Response As String)
    Event OnError(ByVal Errors As SMTPErrors, ByVal Response As String)
    Event OnStatusChange(ByVal Status As SMTPStatus, ByVal Response As String)
#Region " Enums "
    Enum SMTPErrors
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

    Enum SMTPStatus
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
#End Region

#Region " Properties "
    Public Property ESMTP() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Property MessageText() As String
        Get
            MessageText = mvarMessageText
        End Get
        Set(ByVal Value As String)
            mvarMessageText = Value
        End Set
    End Property

    Public Property MessageHTML() As String
        Get
            MessageHTML = mvarMessageHTML
        End Get
        Set(ByVal Value As String)
            mvarMessageHTML = Value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Subject = mvarSubject
        End Get
        Set(ByVal Value As String)
            mvarSubject = Value
        End Set
    End Property

    Public Property Timeout() As Integer
        Get
            Timeout = mvarTimeOut
        End Get
        Set(ByVal Value As Integer)
            mvarTimeOut = Value
        End Set
    End Property

    Public Property Pop3ServerAdress() As String
        Get
            Pop3ServerAdress = mvarPop3Server
        End Get
        Set(ByVal Value As String)
            mvarPop3Server = Value
        End Set
    End Property

    Public Property From() As String
        Get
            From = mvarFrom
        End Get
        Set(ByVal Value As String)
            mvarFrom = Value
        End Set
    End Property

    Public Property FromName() As String
        Get
            FromName = mvarFromName
        End Get
        Set(ByVal Value As String)
            mvarFromName = Value
        End Set
    End Property

    ' The server's username. You can retrieve this in your accounts center provided 
    Public Property UserName() As String
        Get
            UserName = mvarUsername
        End Get
        Set(ByVal Value As String)
            mvarUsername = Value
        End Set
    End Property
    ' The server's password. You can retrieve this in your accounts center provided by your hosting provider.
    Public Property Password() As String
        Get
            Password = mvarPassword
        End Get
        Set(ByVal Value As String)
            mvarPassword = Value
        End Set
    End Property

    Public Property Recipient() As String
        Get
            Recipient = mvarRecipient
        End Get
        Set(ByVal Value As String)
            mvarRecipient = Value
        End Set
    End Property

    Public Property CCRecipient() As String
        Get
            CCRecipient = mvarCCRecipient
        End Get
        Set(ByVal Value As String)
            mvarCCRecipient = Value
        End Set
    End Property

    Public Property BCCRecipient() As String
        Get
            BCCRecipient = mvarBCCRecipient
        End Get
        Set(ByVal Value As String)
            mvarBCCRecipient = Value
        End Set
    End Property

    Public Property Attachments() As Attachments
        Get
            Attachments = mvarAttachments
        End Get
        Set(ByVal Value As Attachments)
            mvarAttachments = Value
        End Set
    End Property
#End Region

#Region " Methods "
    Public Sub AddAttachment(ByVal FileName As String)
        mvarAttachments.Add(FileName)
    End Sub

    Public Sub Clear()
        mvarAttachments.Clear()
        mvarBCCRecipient = ""
        mvarCCRecipient = ""
        mvarMessageText = ""
        mvarMessageHTML = ""
        mvarSubject = ""
    End Sub

    Public Sub RemoveAttachment(ByVal FileName As String)
        mvarAttachments.Remove(FileName)
    End Sub
#End Region

#Region " Server Port Properties "
    ' the property for the mailserver
    Public Property Server() As String
        Get
            Server = mvarServer
        End Get
        Set(ByVal Value As String)
            mvarServer = Value
        End Set
    End Property

    ' Port to send the e-mail from. The Port parameter is used to specify the SMTP port on a remote host. 
    ' If no value is provided for this parameter, the default SMTP port (usually 25) will be used.
    Public Property Port() As Integer
        Get
            Port = mvarPort
        End Get
        Set(ByVal Value As Integer)
            mvarPort = Value
        End Set
    End Property

    ' Port to send the e-mail from.
    Public Property Pop3Port() As Integer
        Get
            Pop3Port = mvarPop3Port
        End Get
        Set(ByVal Value As Integer)
            mvarPop3Port = Value
        End Set
    End Property

#End Region

    Public Sub New()
        mvarAttachments = New Attachments
    End Sub

    Public Function Send(ByVal myUseSSL As Boolean) As SMTPErrors
        'Initialize socket and network stream
        Dim tcpSocket As TcpClient
        Dim ThisStream As NetworkStream
        Dim SSLStream As SslStream
        Try
        Try
            If myUseSSL = False Then
                tcpSocket = New TcpClient
                tcpSocket.Connect(mvarServer, mvarPort)
                ThisStream = tcpSocket.GetStream
            Else
                tcpSocket = New TcpClient(mvarServer, mvarPort)
                SSLStream = New SslStream(tcpSocket.GetStream())
                SSLStream.ReadTimeout = 1000
                SSLStream.WriteTimeout = 1000
                ServicePointManager.ServerCertificateValidationCallback = AddressOf SMTP.ValidateServerCertificate
                'Turn on Encryption. The message will not be sent if no encrype handshake supplied.
                SSLStream.AuthenticateAsClient(mvarServer)
            End If

        Catch exp As Exception
            Debug.WriteLine("Unable to connect : " + exp.Message)
            RaiseEvent OnError(SMTPErrors.ErrorConnect, "Connection Error: " + exp.Message)
            Return SMTPErrors.ErrorConnect
        End Try

        ' Start the connection and send the data
        RaiseEvent OnStatusChange(SMTPStatus.StatusConnect, "*** CONNECTED ***")
        ' All of these variables are used to grab the response from the server. Note that 
        ' just because these variables are used to grab the response, that doesn't stop the 
        ' message from being sent normally. It's just an informative piece.
        Dim sResponse As String = ""
        Dim sReturnCodeER As String = "250"
        Dim sReturnCodeES As String = "250"

        'statics for eacch send
        Dim bytSend As Byte()
        Dim sSendData As String = ""

        If myUseSSL = False Then
            '*** check the mail server on port 25 ***
            ioHelper.gsDebug(0, "", "server port 25 checking")
            If GetResponse(sResponse, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorGetResponse
            'Waiting for a status change response. If so then return "ret" 
            '*** Test on ESMTP RESPONSE ***
            ioHelper.gsDebug(0, "", "server port 25 checking, read test ok: " + sResponse)

            sSendData = "EHLO " & StripLineBreaks(From) & vbLf
        End If

        If mvarESMTP = True Then
            'Extended SMTP
            bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
            If myUseSSL = False Then
                sReturnCodeER = SendMessage(bytSend, ThisStream) ' 250-AUTH=LOGIN PLAIN 
            Else
                sReturnCodeER = SendMessageSSL(bytSend, SSLStream) ' 250-AUTH=LOGIN PLAIN 
            End If
            If sReturnCodeER = SMTPErrors.NoError Then
                sSendData = "HELO " & StripLineBreaks(From) & vbLf
                bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
                If myUseSSL = False Then
                    sReturnCodeES = SendMessage(bytSend, ThisStream)
                Else
                    sReturnCodeES = SendMessageSSL(bytSend, SSLStream)
                End If

                If myUseSSL = False Then
                    '*** SEND Login ***
                    sSendData = "AUTH LOGIN" & vbLf : bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
                    sReturnCodeES = CStr(CInt(sReturnCodeES) + CInt(SendMessage(bytSend, ThisStream)))

                    '*** Wait OK for login PASS***
                    ioHelper.gsDebug(0, "", "AUTH LOGIN")
                    Dim sR As String
                    If GetResponse(sR, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorGetResponse
                    ioHelper.gsDebug(0, "", "AUTH LOGIN sendingn" + sSendData)


                    '*** SEND UserName ***
                    Dim sSendDataV1 As String = mvarUsername & vbLf
                    Dim bytSendV As Byte() = System.Text.Encoding.ASCII.GetBytes(sSendDataV1)
                    ioHelper.gsDebug(0, "", "UER NANE" + sSendDataV1)
                    sReturnCodeES = CStr(CInt(sReturnCodeES) + CInt(SendMessage(bytSendV, ThisStream)))

                    '*** Wait OK for login PASS***
                    ioHelper.gsDebug(0, "", "UER RESPn " + sSendDataV1)
                    If GetResponse(sR, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorGetResponse

                    '*** SEND PASS***
                    ioHelper.gsDebug(0, "", "PASS" + sSendDataV1)
                    Dim sSendDataVP As String = mvarPassword & vbLf
                    bytSendV = System.Text.Encoding.ASCII.GetBytes(sSendDataVP)
                    sReturnCodeES = CStr(CInt(sReturnCodeES) + CInt(SendMessage(bytSendV, ThisStream)))

                    '*** Wait OK for login PASS***
                    If GetResponse(sR, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorGetResponse
                Else
                End If
            Else
                If myUseSSL = False Then
                    sSendData = "HELO " & StripLineBreaks(From) & vbLf
                    bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
                    sReturnCodeES = SendMessage(bytSend, ThisStream)
                End If
                'Standard SMTP
            End If
        Else
            'Standard SMTP
            'No login and password necessary
            sSendData = "HELO " & StripLineBreaks(From) & vbLf
            bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
            If myUseSSL = False Then
                sReturnCodeES = SendMessage(bytSend, ThisStream)
            Else
                sReturnCodeES = SendMessageSSL(bytSend, SSLStream)
            End If
        End If

        'Raise Error if no response is returned
        If sReturnCodeES <> SMTPErrors.NoError Then
            RaiseEvent OnError(SMTPErrors.ErrorSendMessage, "Error Sending Email")
            Return SMTPErrors.ErrorSendMessage
        End If

        ' Send the MAIL From
        RaiseEvent OnStatusChange(SMTPStatus.StatusEndFileEncode, "*** MAIL FROM ***")
        sSendData = "MAIL From: <" & StripLineBreaks(From) & ">" & vbLf
        bytSend = System.Text.Encoding.ASCII.GetBytes(sSendData)
        If myUseSSL = False Then
            If SendMessage(bytSend, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        Else
            If SendMessageSSL(bytSend, SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        End If


        ' Start sending the To: recipients
        RaiseEvent OnStatusChange(SMTPStatus.StatusTORecipients, "*** RECEIPENTS ***")
        If myUseSSL = False Then
            If SendToRecipients(mvarRecipient, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        Else
            If SendToRecipientsSSL(mvarRecipient, SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        End If

#Region " CC & BCC "
        '' Start sending the CC: recipients
        RaiseEvent OnStatusChange(SMTPStatus.StatusCCRecipients, "*** CC RECEIPENTS ***")
        If String.IsNullOrEmpty(mvarCCRecipient) Then
        ElseIf myUseSSL = False Then
            If SendToRecipients(mvarCCRecipient, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        Else
            If SendToRecipientsSSL(mvarCCRecipient, SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        End If

        ' Start sending the BCC: recipients
        RaiseEvent OnStatusChange(SMTPStatus.StatusBCCRecipients, "*** BCC RECEIPENTS ***")
        If String.IsNullOrEmpty(mvarBCCRecipient) Then
        ElseIf myUseSSL = False Then
            If SendToRecipients(mvarBCCRecipient, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        Else
            If SendToRecipientsSSL(mvarBCCRecipient, SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorInvalidResponse
        End If
#End Region

        'Get the current date
        Dim sDate As String = GetEmailDateTime()

        ' Start the message data
        RaiseEvent OnStatusChange(SMTPStatus.StatusStartMessage, "*** DATA ***")
        bytSend = System.Text.Encoding.ASCII.GetBytes("DATA" & vbLf)
        If myUseSSL = False Then
            If SendMessage(bytSend, ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        Else
            If SendMessageSSL(bytSend, SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        End If


#Region " Headers "
        ' The FROM: Header
        sSendData = "FROM: " & Chr(34)
        Dim sFromName As String = StripLineBreaks(mvarFromName)
        If (sFromName.Length <> 0) Then sSendData += If(sFromName.Length > 25, Mid(sFromName, 1, 22) & "...", sFromName)
        sSendData += Chr(34) & " <" & StripLineBreaks(From) & ">" & vbLf
        For Each sTo As String In Split(mvarRecipient, vbLf)
            sSendData += "TO: <" & StripLineBreaks(sTo) & ">" & vbLf
        Next

        ' CC recipients
        If Not String.IsNullOrEmpty(mvarCCRecipient) Then
            For Each sCc As String In Split(mvarCCRecipient, vbLf)
                sSendData += "Cc: <" & StripLineBreaks(sCc) & ">" & vbLf
            Next
        End If

        ' BCC recipients are only given in the RCPT commands, not in the headers
        ' The SUBJECT: Header
        sSendData += "SUBJECT: " & StripLineBreaks(mvarSubject) & vbLf
        ' The DATE Header
        sSendData += "DATE: " & sDate & vbLf
#End Region

        ' Send the MIME-VERSION: Header
        sSendData += "MIME-VERSION: 1.0" & vbLf

        'Raise an error and return false if they didn't specify either text or HTML
        If (mvarMessageText.Length = 0) And (mvarMessageHTML.Length = 0) Then
            RaiseEvent OnError(SMTPErrors.ErrorSendMessage, "No text to send")
            Return SMTPErrors.ErrorSendMessage
        End If

        ' Get a boundry
        Dim sBoundry As String = (DateTime.Now.Ticks.ToString("x"))

        ' Send the Content-Type: MULTIPART/MIXED; header
        sSendData += "Content-Type: MULTIPART/MIXED;" & vbLf

        ' Send the boundry
        sSendData += Chr(9) & "BOUNDARY=" & Chr(34) & sBoundry & Chr(34) & vbLf & vbLf

        ' Send a blank line
        sSendData += vbLf

        ' Send the boundry again
        sSendData += "--" & sBoundry & vbLf

        ' If theres plain text then send it
        If ConvertRtfToText(mvarMessageText).Length > 0 Then
            ' Send the content type and character set
            sSendData += "Content-Type: TEXT/PLAIN;" & vbLf
            sSendData += vbTab & "CHARSET=" & Chr(34) & "us-ascii" + Chr(34) & vbLf

            ' Send a blank line
            sSendData += vbLf
            ' Send the text message        
            sSendData += ConvertRtfToText(mvarMessageText) & vbLf

            ' Send another blank line
            sSendData += vbLf
        End If

        ' If we have HTML text
        If mvarMessageHTML.Length > 0 Then
            If ConvertRtfToText(mvarMessageText).Length > 0 Then sSendData += "--" & sBoundry & vbLf
            ' then set the HTML heading
            sSendData += "Content-Type: TEXT/HTML;" & vbLf
            sSendData += vbTab & "CHARSET=" & Chr(34) & "us-ascii" + Chr(34) & vbLf

            ' send a blank line
            sSendData += vbLf
            ' Send the HTML
            sSendData += mvarMessageHTML & vbLf

            ' Send another blank line
            sSendData += vbLf
        End If

        ' If we've got attachments, send the start of the mime message.
        If mvarAttachments.Count > 0 Then
            ' Send another blank line
            sSendData += "--" & sBoundry & vbLf

            With mvarAttachments
                ' For each file, send the file details
                For i As Integer = 0 To .Count - 1
                    ' Make sure the file exists
                    If Dir(.Item(i)) = "" Then
                        RaiseEvent OnError(SMTPErrors.ErrorSendMessage, "File to attach does not exist")
                        Return SMTPErrors.ErrorSendMessage
                    End If

                    'Send the content type
                    sSendData += "ContentType: OctetStream;" & vbLf

                    ' send the name and include the file size
                    Dim myName As String = Dir(.Item(i))
                    Dim myFile As FileInfo = New FileInfo(.Item(i))
                    Dim myLength As Long = myFile.Length
                    sSendData += vbTab & "Name=" & Chr(34) & myName & Chr(34) & "; SIZE=" & myLength & ";" & vbLf

                    ' send the transfer encoding and a blank line
                    sSendData += "Content-Transfer-Encoding: Base64" & vbLf & vbLf
                    ' finally send the encoded file
                    If myUseSSL = False Then
                        If SendMessage(System.Text.Encoding.ASCII.GetBytes(sSendData), ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
                    Else
                        If SendMessageSSL(System.Text.Encoding.ASCII.GetBytes(sSendData), SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
                    End If

                    'Set the send data back to nothing for the next one        
                    sSendData = ""
                    RaiseEvent OnStatusChange(SMTPStatus.StatusStartFileEncode, "*** START ENCODING ATTACHMENT " & (i + 1) & " ***")

                    Dim bToBase64 As String = ConvertToBase64(.Item(i))

                    ' send the file as a base64 encoded string
                    sSendData += bToBase64

                    ' end the base64 encoding with a blank line
                    sSendData += vbLf & vbLf

                    ' add in the next boundry, or the closing one after the last file
                    sSendData += "--" & sBoundry & If(i = .Count - 1, "--", "") & vbLf

                    RaiseEvent OnStatusChange(SMTPStatus.StatusEndFileEncode, "*** END ENCODING ATTACHMENT " & (i + 1) & " ***")
                Next
            End With
        End If

        If mvarAttachments.Count = 0 Then sSendData += "--" & sBoundry & "--" & vbLf
        ' We've come to the end of the message, so send a terminating period and a line feed.
        ' remove another line feed becouse of enough linefeeds at other positions
        sSendData += "." + vbLf

        ' Send the complete Email
        RaiseEvent OnStatusChange(SMTPStatus.StatusEndMessage, "*** SEND MAIL COMPLETE ***")
        If myUseSSL = False Then
            If SendMessage(System.Text.Encoding.ASCII.GetBytes(sSendData), ThisStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        Else
            If SendMessageSSL(System.Text.Encoding.ASCII.GetBytes(sSendData), SSLStream) <> SMTPErrors.NoError Then Return SMTPErrors.ErrorSendMessage
        End If

        'And for unknown test, in the past had an issue with sending to some addresses... so better to test for return as this point
        Dim sRcp As String
        For Each sAddr As String In Split(mvarRecipient, vbLf)
            sRcp = sAddr
            If myUseSSL = False Then
                If SendToRecipients(sRcp, ThisStream) <> SMTPErrors.NoError Then
                    RaiseEvent OnError(SMTPErrors.ErrorRecipientNotFound, "Recipient address not found. Email may not have been delivered to " + sRcp)
                    Return SMTPErrors.ErrorRecipientNotFound
                End If
            Else
                If SendToRecipientsSSL(sRcp, SSLStream) <> SMTPErrors.NoError Then
                    RaiseEvent OnError(SMTPErrors.ErrorRecipientNotFound, "Recipient address not found. Email may not have been delivered to " + sRcp)
                    Return SMTPErrors.ErrorRecipientNotFound
                End If
            End If
        Next

        'quit the connection
        If myUseSSL = False Then
            SendMessage(System.Text.Encoding.ASCII.GetBytes("QUIT" & vbLf), ThisStream)
        Else
            SendMessageSSL(System.Text.Encoding.ASCII.GetBytes("QUIT" & vbLf), SSLStream)
        End If

        RaiseEvent OnStatusChange(SMTPStatus.StatusClose, "*** Close ***")

        'defaults
        Return SMTPErrors.NoError
        Finally
            If SSLStream IsNot Nothing Then SSLStream.Close()
            If tcpSocket IsNot Nothing Then tcpSocket.Close()
        End Try
    End Function

    Private Function GetEmailDateTime() As String
        'Used within SendMail to clean up the DateTime to the correct format
        'for proper use on the SendMail string.  Format:
        'Mon, 15 Mar 2004 12:00 -0600
        '<day of the week>, <date> <month of the year> <complete year> <hour, in 24 hour format>
        '<mins>:<secs> <GMT or time zone offset - for Cen, you'd get -0600 all year long>

        Dim strReply As String
        strReply = DateTime.Now.ToString("ddd, d MMM yyyy HH:mm:ss zzz", CultureInfo.InvariantCulture)
        Return strReply.Remove(strReply.Length - 3, 1)
    End Function

    Private Shared Function StripLineBreaks(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace(vbCr, "").Replace(vbLf, "")
    End Function

    Private Function SendMessage(ByVal bSendData() As Byte, ByVal ThisStream As NetworkStream) As SMTPErrors
        'Converts the string into bytes and send it 
        Try
            ThisStream.Write(bSendData, 0, bSendData.Length)
            Return SMTPErrors.NoError
        Catch exp As Exception
            RaiseEvent OnError(SMTPErrors.ErrorSendMessage, "Error Sending Message - " & exp.Message)
            Return SMTPErrors.ErrorSendMessage
        End Try
    End Function

    Private Function GetResponse(ByRef strResponse As String, ByVal ThisStream As NetworkStream) As SMTPErrors
        'Initialize timing variable and counter

        Dim oDateTime As DateTime
        Dim myTick As Integer
        Dim oComplete As DateTime

        'Set start time
        oDateTime = DateTime.Now
        myTick = 0

        Do While (ThisStream.DataAvailable = False)
            myTick += 1

            'Only do it for every 1000 loops to save processor time
            If (myTick = 1000) Then
                myTick = 0
                oComplete = DateTime.Now
                'Raise timeout error if no response
                If (oComplete - oDateTime).TotalSeconds > mvarTimeOut Then
                    RaiseEvent OnError(SMTPErrors.ErrorTimeOut, "Timeout while sending message")
                    Return SMTPErrors.ErrorTimeOut
                End If
            End If
        Loop

        'Set bytes to size of socket
        Dim bytes(255) As Byte

        Dim bytesRead As Integer
        strResponse = ""
        Do While (ThisStream.DataAvailable = True)
            'Read response from stream and convert to ASCII characters.
            bytesRead = ThisStream.Read(bytes, 0, 255)

            'Add the response from the server.
            strResponse += System.Text.ASCIIEncoding.ASCII.GetString(bytes, 0, bytesRead)
        Loop
    End Function

    Private Function SendToRecipients(ByRef sRecip As String, ByVal ThisStream As NetworkStream) As SMTPErrors
        Dim sReturnCodeES As String

        'Initialize data to send
        Dim sSendData As String = ""

        'Raise SendMail Error if no recipients
        If (sRecip.Length = 0) Then
            RaiseEvent OnError(SMTPErrors.ErrorNoRecipients, "There are no recipients to send to")
            'Return an error
            Return SMTPErrors.ErrorNoRecipients
        End If

        Dim iStart As Integer
        Dim iPos As Integer

        iStart = 0
        iPos = 0
        Do While ((iPos <> -1) And (iStart <= sRecip.Length))
            iPos = sRecip.IndexOf(vbLf, iStart)
            If (iPos <> -1) Then
                sSendData = "RCPT TO: <" & StripLineBreaks(Mid(sRecip, iStart + 1, iPos - iStart)) & ">" & vbLf
                iStart = iPos + 1
            Else
                sSendData = "RCPT TO: <" & StripLineBreaks(Mid(sRecip, iStart + 1)) & ">" & vbLf
            End If

            'Get the response
            sReturnCodeES = SendMessage(System.Text.Encoding.ASCII.GetBytes(sSendData), ThisStream)
            If sReturnCodeES <> SMTPErrors.NoError Then
                RaiseEvent OnError(SMTPErrors.ErrorInvalidResponse, "Invalid response after sending recipients")
                'Return Error
                Return SMTPErrors.ErrorInvalidResponse
            End If

        Loop

        'Default
        Return SMTPErrors.NoError
    End Function

    Private Function ConvertToBase64(ByVal strFile As String) As String
        Dim sRead As FileStream
        Dim nFileLength As Integer
        Dim nStartPosition As Integer = 0
        Dim bytsocket As Byte()
        Dim bytFileData() As Byte

        Try
            ' Read the file in a byte array
            sRead = New FileStream(strFile, FileMode.Open, FileAccess.Read)
            nFileLength = CType(sRead.Length, Integer)
            ReDim bytFileData(nFileLength - 1)
            sRead.Read(bytFileData, 0, nFileLength)
            sRead.Close()

            ' convert to byte 64 & add to byte
            bytsocket = System.Text.Encoding.ASCII.GetBytes(Convert.ToBase64String(bytFileData))
            nFileLength = bytsocket.Length

        Catch exp As Exception
            RaiseEvent OnError(SMTPErrors.ErrorReadingAttachment, "Unable to read attachment: " + exp.Message)
            Throw exp
        End Try
        ConvertToBase64 = Convert.ToBase64String(bytFileData)
    End Function

    Public Function GetBase64String(ByVal Value As String) As String
        GetBase64String = EncodeBase64(Value, 0, Value.Length)
    End Function

#Region " Send Overload Functions "
    ''' <summary>
    ''' Send a message in a single string array
    ''' </summary>
    ''' <param name="message">The message in the array line by line to send</param>
    ''' <param name="reply">The reply from the server in the array line by line as returned</param>
    Public Function Send(ByVal message() As String, ByRef reply() As String) As SMTPErrors
        'Initialize socket and network stream
        Dim tcpSocket As New TcpClient
        Dim ThisStream As NetworkStream

        Try
            tcpSocket.Connect(mvarServer, mvarPort)
            ThisStream = tcpSocket.GetStream
        Catch exp As Exception
            RaiseEvent OnError(SMTPErrors.ErrorConnect, "Connection Error: " + exp.Message)
            Return SMTPErrors.ErrorConnect
        End Try


    End Function
#End Region

#Region " SSL FUNCTIONS "

    Private Function SendMessageSSL(ByVal bSendData() As Byte, ByVal ThisStream As SslStream) As SMTPErrors
        Try
            ThisStream.Write(bSendData, 0, bSendData.Length)
            Return SMTPErrors.NoError
        Catch exp As Exception
            RaiseEvent OnError(SMTPErrors.ErrorSendMessage, "Error Sending Message - " & exp.Message)
            Return SMTPErrors.ErrorSendMessage
        End Try
    End Function

    Private Function GetResponseSSL(ByRef strResponse As String, ByVal ThisStream As SslStream) As SMTPErrors
        'Initialize timing variable and counter
        Dim oDateTime As DateTime = DateTime.Now
        Dim myTick As Integer = 0

        ''Set bytes to size of socket  
        Dim bytes(255) As Byte
        Dim bytesPerCall As Integer
        Do While (True)
            'Read response from stream and convert to ASCII characters.
            bytesPerCall = ThisStream.Read(bytes, 0, 255)
            strResponse += System.Text.ASCIIEncoding.ASCII.GetString(bytes, 0, bytesPerCall)
            ' The server will not tell us the length of its response, instead we must examine the 
            ' string as it arrives. This method can be wont to loop as long as necessary.
            If strResponse.Substring(strResponse.Length - 2) = vbCrLf Then Exit Do
        Loop
        RaiseEvent OnResponse(strResponse)
    End Function

    Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    Private Function SendToRecipientsSSL(ByRef sRecip As String, ByVal ThisStream As SslStream) As SMTPErrors
        Dim sReturnCodeES As String

        'Initialize data to send
        Dim sSendData As String = ""

        'Raise SendMail Error if no recipients
        If (sRecip.Length = 0) Then
            RaiseEvent OnError(SMTPErrors.ErrorNoRecipients, "There are no recipients to send to")
            'Return an error
            Return SMTPErrors.ErrorNoRecipients
        End If

        Dim iStart As Integer = 0
        Dim iPos As Integer = 0

        Do While ((iPos <> -1) And (iStart <= sRecip.Length))
            iPos = sRecip.IndexOf(vbLf, iStart)
            If (iPos <> -1) Then
                sSendData = "RCPT TO: <" & StripLineBreaks(Mid(sRecip, iStart + 1, iPos - iStart)) & ">" & vbLf
                iStart = iPos + 1
            Else
                sSendData = "RCPT TO: <" & StripLineBreaks(Mid(sRecip, iStart + 1)) & ">" & vbLf
            End If

            'Get the response
            sReturnCodeES = SendMessageSSL(System.Text.Encoding.ASCII.GetBytes(sSendData), ThisStream)
            If sReturnCodeES <> SMTPErrors.NoError Then
                RaiseEvent OnError(SMTPErrors.ErrorInvalidResponse, "Invalid response after sending recipients")
                'Return Error
                Return SMTPErrors.ErrorInvalidResponse
            End If
        Loop
        'Default
        Return SMTPErrors.NoError
    End Function

#End Region

End Class
End Namespace
