' Declares the shape of an SMTP mail client: settings for server, ports, sender, credentials,
' recipients, message bodies and attachments, plus events that report server replies, errors and
' progress stages. Outcomes are expressed through the SMTPErrors and SMTPStatus enumerations,
' which the Send overloads and the private helpers return or carry. Helpers come in parallel
' overloads taking either a NetworkStream or an SslStream, so each step exists for plain and TLS
' connections. The shared ValidateServerCertificate function decides whether a TLS server
' certificate is accepted.
Imports System.IO
Imports System.Net.Sockets
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Namespace SELRETO

    Public Class MailSender

        ''' <summary>
        ''' OnResponse carries the server reply as plain text, while OnError and OnStatusChange
        ''' carry the enum values declared below, so handlers receive typed codes rather than
        ''' strings to parse.
        ''' </summary>
        Public Event OnResponse(ByVal sender As Object, ByVal Response As String)
        Public Event OnError(ByVal sender As Object, ByVal [Error] As MailSender.SMTPErrors)
        Public Event OnStatusChange(ByVal sender As Object, ByVal Status As MailSender.SMTPStatus)


        ''' <summary>
        ''' Values are explicit and start with NoError = 0, so a zero or default SMTPErrors means
        ''' success; callers that compare against integers depend on these numbers staying fixed.
        ''' </summary>
        Public Enum SMTPErrors
            NoError = 0
            ErrorTimeOut = 1
            ErrorSendMessage = 2
            ErrorGetResponse = 3
            ErrorInvalidResponse = 4
            ErrorRecipientNotFound = 5
            ErrorNoRecipients = 6
            ErrorConnect = 7
            ErrorReadingAttachment = 8
            ErrorSSLAuthentication = 9
        End Enum

        ''' <summary>
        ''' No explicit values are given, so members number from 0 in declaration order:
        ''' StatusConnect is 0 and StatusClose is 8. Inserting or reordering members changes the
        ''' numbers that handlers see.
        ''' </summary>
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

        ''' <summary>
        ''' This field is shared by every instance and is created once by the shared constructor, so
        ''' its contents are common to all MailSender objects in the process.
        ''' </summary>
        Private Shared _validMailAddress As ArrayList
        Private _message As String
        Private _lTimeout As Integer
        ''' <summary>
        ''' It explicitly starts as Nothing, so any code reading it has to handle an absent
        ''' attachment collection.
        ''' </summary>
        Private _Attachments As Attachments = Nothing
        Private _pop3Server As String
        Private _from As String
        Private _fromname As String
        Private _userName As String
        Private _password As String
        Private _pop3Port As Integer
        Private _recipient As String
        Private _CCRecipient As String
        Private _BCCRecipient As String
        Private _subject As String
        Private _messageText As String
        Private _MessageHTML As String
        Private _port As Integer
        Private _UseSSL As Boolean

        ''' <summary>
        ''' This runs once before the type is first used, so _validMailAddress is already an empty
        ''' ArrayList, not Nothing, when instance code reaches it.
        ''' </summary>
        Shared Sub New()
            _validMailAddress = New ArrayList
        End Sub

        ''' <summary>
        ''' The getter returns True whatever was assigned, because the setter stores nothing.
        ''' </summary>
        Public Property ESMTP() As Boolean
            Get

                Return True
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        Public Property MessageText() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property MessageHTML() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Subject() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Timeout() As Integer
            Get

            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

        Public Property Pop3ServerAdress() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property From() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property FromName() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property UserName() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Password() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Recipient() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property CCRecipient() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property BCCRecipient() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Attachments() As Attachments
            Get

            End Get
            Set(ByVal Value As Attachments)

            End Set
        End Property

        Public Sub AddAttachment(ByVal FileName As String)

        End Sub

        Public Sub Clear()

        End Sub

        Public Sub RemoveAttachment(ByVal FileName As String)

        End Sub

        Public Property Server() As String
            Get

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Port() As Integer
            Get

            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

        Public Property Pop3Port() As Integer
            Get

            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Nothing converted to an enum is 0, so this overload yields SMTPErrors.NoError for either
        ''' value of myUseSSL.
        ''' </summary>
        Public Function Send(ByVal myUseSSL As Boolean) As MailSender.SMTPErrors

            Return Nothing
        End Function

        Private Function GetResponse() As String

        End Function


        Private Function SendEHLO(ByVal localdns As Byte(), ByVal stm As NetworkStream) As MailSender.SMTPErrors

        End Function


        Private Function SendUSER(ByRef localdns As String, ByVal stm As NetworkStream) As MailSender.SMTPErrors

        End Function

        Private Function SendPASS(ByRef localdns As String, ByVal stm As NetworkStream) As MailSender.SMTPErrors

        End Function

        Private Function EncodeValue(ByVal Value As String) As String

        End Function


        Public Function GetBase64String(ByVal Value As String) As String

        End Function

        ''' <summary>
        ''' This also evaluates to NoError (0), and reply keeps whatever array the caller passed,
        ''' since nothing assigns to it.
        ''' </summary>
        Public Function Send(ByVal message As String(), ByRef reply As String()) As MailSender.SMTPErrors

            Return Nothing
        End Function

        ''' <summary>
        ''' These SslStream overloads mirror the NetworkStream versions above, so the same step can
        ''' be called on a plain or a TLS connection with no change at the call site.
        ''' </summary>
        Private Function SendEHLO(ByVal localdns As Byte(), ByVal stream As SslStream) As MailSender.SMTPErrors

        End Function


        Private Function SendUSER(ByRef localdns As String, ByVal stm As SslStream) As MailSender.SMTPErrors

        End Function

        Private Function SendPASS(ByRef localdns As String, ByVal stm As SslStream) As MailSender.SMTPErrors

        End Function


        ''' <summary>
        ''' Its signature matches RemoteCertificateValidationCallback. It accepts a certificate only
        ''' when SslPolicyErrors is None, so a name mismatch, a missing certificate or a chain error
        ''' each cause the server certificate to be rejected.
        ''' </summary>
        Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean

            Return sslPolicyErrors = SslPolicyErrors.None
        End Function

    End Class
End Namespace
