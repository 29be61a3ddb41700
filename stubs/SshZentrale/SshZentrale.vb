' Stand-in for the intrusion panel of 006_CALBEVIO (EXE driver DRANETRA_113.EXE), which there is no device of here:
' an SSH server (Microsoft.DevTunnels.Ssh) on a loopback port that logs one user on with his password and answers an
' "exec" request with the lines set for that command (";"-separated lists, as the driver's MappedElements read them).
' For the driver tests; compile this file into the test project with the package Microsoft.DevTunnels.Ssh.Tcp.
Imports System.Security.Claims
Imports System.Threading
Imports Microsoft.DevTunnels.Ssh
Imports Microsoft.DevTunnels.Ssh.Algorithms
Imports Microsoft.DevTunnels.Ssh.Events
Imports Microsoft.DevTunnels.Ssh.Messages
Imports Microsoft.DevTunnels.Ssh.Tcp

Public Class SshZentrale
    Implements IDisposable

    ''' <summary>Output of each command the panel knows; another command ends with exit status 127.</summary>
    Public ReadOnly Ausgabe As New Dictionary(Of String, String)
    Public ReadOnly Port As Integer
    Private ReadOnly m_Server As SshServer

    Public Sub New(ByVal Benutzer As String, ByVal Passwort As String)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' SSH.NET 2020 takes DH group 14 with SHA-256 and an "ssh-rsa" host key; Mono has no ECDH/ECDsa.
        Dim Konfig As New SshSessionConfiguration()
        Konfig.KeyExchangeAlgorithms.Clear()
        Konfig.KeyExchangeAlgorithms.Add(SshAlgorithms.KeyExchange.DHGroup14Sha256)
        Dim Hostschlüssel As New SshRsa
        Konfig.PublicKeyAlgorithms.Clear()
        Konfig.PublicKeyAlgorithms.Add(Hostschlüssel)
        m_Server = New SshServer(Konfig, New TraceSource("SshZentrale"))
        m_Server.Credentials = New SshServerCredentials(Hostschlüssel.GenerateKeyPair())
        AddHandler m_Server.SessionAuthenticating, Sub(s, e)
                                                       If e.AuthenticationType = SshAuthenticationType.ClientPassword AndAlso e.Username = Benutzer AndAlso e.Password = Passwort Then e.AuthenticationTask = Task.FromResult(New ClaimsPrincipal())
                                                   End Sub
        AddHandler m_Server.ChannelOpening, Sub(s, e) AddHandler e.Channel.Request, AddressOf Befehl
        m_Server.AcceptSessionsAsync(Port, Net.IPAddress.Loopback)
    End Sub

    ' "exec": the output goes after the request's success, then the channel closes with the exit status.
    Private Sub Befehl(ByVal Kanal As SshChannel, ByVal e As SshRequestEventArgs(Of ChannelRequestMessage))
        If e.RequestType <> ChannelRequestTypes.Command Then Return
        Dim Text As String = Nothing
        Dim Bekannt As Boolean = Ausgabe.TryGetValue(e.Request.ConvertTo(Of CommandRequestMessage)().Command, Text)
        e.IsAuthorized = True
        e.ResponseContinuation = Async Function(m)
                                     If Bekannt Then Await Kanal.SendAsync(Buffer.From(System.Text.Encoding.UTF8.GetBytes(Text)), CancellationToken.None)
                                     Await Kanal.CloseAsync(If(Bekannt, 0UI, 127UI))
                                 End Function
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Server.Dispose()
    End Sub

    ''' <summary>"ssh-rsa" host key signatures (RSA with SHA-1), which the library itself only makes with SHA-2.</summary>
    Private Class SshRsa
        Inherits Rsa
        Implements ISigner

        Private m_Rsa As Security.Cryptography.RSA

        Public Sub New()
            MyBase.New(KeyAlgorithmName, "SHA2-256")
        End Sub

        Public Overrides Function CreateSigner(ByVal Schlüssel As IKeyPair) As ISigner
            Dim s As New SshRsa With {.m_Rsa = Security.Cryptography.RSA.Create()}
            s.m_Rsa.ImportParameters(CType(Schlüssel, KeyPair).ExportParameters(True))
            Return s
        End Function

        Public ReadOnly Property DigestLength As Integer Implements ISigner.DigestLength
            Get
                Return m_Rsa.KeySize \ 8
            End Get
        End Property

        Public Sub Sign(ByVal Daten As Buffer, ByVal Signatur As Buffer) Implements ISigner.Sign
            Buffer.From(m_Rsa.SignData(Daten.ToArray(), Security.Cryptography.HashAlgorithmName.SHA1, Security.Cryptography.RSASignaturePadding.Pkcs1)).CopyTo(Signatur, 0)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Rsa.Dispose()
        End Sub
    End Class
End Class
