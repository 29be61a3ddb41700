' Stand-in for the SnmpSharpNet library (not served): SNMPv3 with the user-based security model (RFC 3412, 3414, 3826).
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text

Public Enum AuthenticationDigests
    None
    MD5
    SHA1
End Enum

Public Enum PrivacyProtocols
    None
    DES
    TripleDES
    AES128
    AES192
    AES256
End Enum

''' <summary>User, keys and the agent's engine (from Discovery) for SNMPv3 requests.</summary>
Public Class SecureAgentParameters
    ''' <summary>
    ''' The library exposes these values as public properties built on its own types, such as an
    ''' OctetString engine ID. This stub keeps them as Friend fields, so code outside the assembly
    ''' can set them only through authPriv.
    ''' </summary>
    Friend User As String = ""
    Friend Auth As AuthenticationDigests
    Friend AuthSecret As String = ""
    Friend Priv As PrivacyProtocols
    Friend PrivSecret As String = ""
    Friend EngineId() As Byte = New Byte() {}
    Friend EngineBoots As Integer
    Friend EngineTime As Integer
    Friend Uhr As Stopwatch = Stopwatch.StartNew

    Public Sub authPriv(ByVal userName As String, ByVal authDigest As AuthenticationDigests, ByVal authSecret As String, ByVal privProtocol As PrivacyProtocols, ByVal privSecret As String)
        User = userName : Auth = authDigest : Me.AuthSecret = authSecret : Priv = privProtocol : Me.PrivSecret = privSecret
    End Sub

    ''' <summary>msgFlags: 1 auth, 2 priv.</summary>
    Friend ReadOnly Property Flags As Byte
        Get
            If Auth = AuthenticationDigests.None Then Return 0
            Return If(Priv = PrivacyProtocols.None, CByte(1), CByte(3))
        End Get
    End Property

    Friend Function Hash() As HashAlgorithm
        Return If(Auth = AuthenticationDigests.SHA1, CType(New SHA1Managed, HashAlgorithm), New MD5CryptoServiceProvider)
    End Function

    ''' <summary>The password localised to the engine (RFC 3414 A.2).</summary>
    Friend Function Schluessel(ByVal passwort() As Byte) As Byte()
        Dim lang(1048575) As Byte
        For i As Integer = 0 To lang.Length - 1
            lang(i) = passwort(i Mod passwort.Length)
        Next
        Dim ku() As Byte = Hash.ComputeHash(lang)
        Return Hash.ComputeHash(ku.Concat(EngineId).Concat(ku).ToArray)
    End Function

    Friend Function AuthKey() As Byte()
        Return Schluessel(Encoding.Default.GetBytes(AuthSecret))
    End Function

    ''' <summary>The privacy key, extended to the length the cipher needs.</summary>
    Friend Function PrivKey() As Byte()
        Dim k() As Byte = Schluessel(Encoding.Default.GetBytes(PrivSecret))
        While k.Length < 32
            If Priv = PrivacyProtocols.TripleDES Then
                k = k.Concat(Schluessel(k.Skip(k.Length - Hash.HashSize \ 8).ToArray)).ToArray
            Else
                k = k.Concat(Hash.ComputeHash(k)).ToArray
            End If
        End While
        Return k
    End Function
End Class

''' <summary>An SNMPv3 answer.</summary>
Public Class SnmpV3Packet
    ''' <summary>
    ''' Only the scoped PDU is carried here. The library's SnmpV3Packet also exposes the message
    ''' header and the USM security parameters of the answer.
    ''' </summary>
    Public Property ScopedPdu As Pdu
End Class

''' <summary>An SNMPv3 agent on UDP port 161.</summary>
Public Class UdpTarget
    Private _udp As UdpClient
    Private _msgId As Integer = Environment.TickCount And &HFFFFFF
    Private _salt As Long = Environment.TickCount
    Public Property Timeout As Integer = 2000
    Public Property Retry As Integer = 1

    Public Sub New(ByVal peer As IpAddress)
        _udp = New UdpClient(peer._adresse.AddressFamily)
        ' The receive timeout is taken from Timeout only once, here in the constructor. In this
        ' stub, a value assigned to Timeout afterwards never reaches the socket, while the library
        ' applies its timeout and retry settings on each request.
        _udp.Client.ReceiveTimeout = Timeout
        _udp.Connect(peer._adresse, 161)
    End Sub

    Public Sub Close()
        _udp.Close()
    End Sub

    ''' <summary>Learns the agent's engine ID, boots and time from its report to an empty request.</summary>
    Public Function Discovery(ByVal param As SecureAgentParameters) As Boolean
        Dim leer As New SecureAgentParameters
        Dim antwort As SnmpV3Packet = Senden(New Pdu, leer)
        If antwort Is Nothing OrElse leer.EngineId.Length = 0 Then Return False
        param.EngineId = leer.EngineId : param.EngineBoots = leer.EngineBoots : param.EngineTime = leer.EngineTime
        param.Uhr = Stopwatch.StartNew
        Return True
    End Function

    ''' <summary>Sends the PDU with the user's security; once more when the agent reports our time outside its window.</summary>
    Public Function Request(ByVal pdu As Pdu, ByVal param As SecureAgentParameters) As SnmpV3Packet
        Dim antwort As SnmpV3Packet = Senden(pdu, param)
        If antwort IsNot Nothing AndAlso antwort.ScopedPdu.Type = PduType.Report AndAlso antwort.ScopedPdu.VbList.Count > 0 _
            AndAlso antwort.ScopedPdu.VbList(0).Oid.ToString = "1.3.6.1.6.3.15.1.1.2.0" Then antwort = Senden(pdu, param)
        Return antwort
    End Function

    Private Function Senden(ByVal pdu As Pdu, ByVal param As SecureAgentParameters) As SnmpV3Packet
        Dim msgId As Integer = Threading.Interlocked.Increment(_msgId)
        pdu.RequestId = msgId
        Dim zeit As Integer = param.EngineTime + CInt(param.Uhr.ElapsedMilliseconds \ 1000)
        Dim daten() As Byte = Ber.Seq(&H30, Ber.Str(param.EngineId), Ber.Str(New Byte() {}), pdu.Kodiert)
        Dim privParam() As Byte = New Byte() {}
        If (param.Flags And 2) <> 0 Then daten = Ber.Str(Verschluesseln(daten, param, zeit, privParam))
        Dim authParam() As Byte = If((param.Flags And 1) <> 0, New Byte(11) {}, New Byte() {})
        Dim vorAuth() As Byte = Ber.Str(param.EngineId).Concat(Ber.Int(param.EngineBoots)).Concat(Ber.Int(zeit)).Concat(Ber.Str(Encoding.Default.GetBytes(param.User))).ToArray
        Dim usm() As Byte = Ber.Str(Ber.Seq(&H30, vorAuth, Ber.Str(authParam), Ber.Str(privParam)))
        Dim kopf() As Byte = Ber.Int(3).Concat(Ber.Seq(&H30, Ber.Int(msgId), Ber.Int(65507), Ber.Str(New Byte() {CByte(param.Flags Or 4)}), Ber.Int(3))).ToArray
        Dim paket() As Byte = Ber.Seq(&H30, kopf, usm, daten)
        If authParam.Length > 0 Then
            ' Place of the 12 zero bytes: behind the headers of message, usm string and usm sequence.
            Dim innen As Integer = kopf.Length + usm.Length + daten.Length
            Dim pos As Integer = paket.Length - innen + kopf.Length + (usm.Length - (vorAuth.Length + 14 + Ber.Str(privParam).Length)) + vorAuth.Length + 2
            Array.Copy(Hmac(paket, param), 0, paket, pos, 12)
        End If
        For versuch As Integer = 0 To Retry
            _udp.Send(paket, paket.Length)
            Try
                Do
                    Dim von As IPEndPoint = Nothing
                    Dim antwort As SnmpV3Packet = Lesen(_udp.Receive(von), param, msgId)
                    If antwort IsNot Nothing Then Return antwort
                Loop
            Catch ex As SocketException
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>Decodes an answer; Nothing for another message ID. Takes over the engine's ID, boots and time.</summary>
    Private Function Lesen(ByVal paket() As Byte, ByVal param As SecureAgentParameters, ByVal msgId As Integer) As SnmpV3Packet
        Dim l As New Ber.Leser(paket)
        l.Kopf() : l.LiesInt()
        l.Kopf()
        If l.LiesInt <> msgId Then Return Nothing
        l.LiesInt()
        Dim flags As Byte = l.LiesBytes()(0)
        l.LiesInt()
        l.Kopf() : l.Kopf()
        Dim engineId() As Byte = l.LiesBytes
        Dim boots As Integer = CInt(l.LiesInt), zeit As Integer = CInt(l.LiesInt)
        l.LiesBytes()
        Dim authPos As Integer = l.Pos + 2
        Dim authParam() As Byte = l.LiesBytes
        Dim privParam() As Byte = l.LiesBytes
        If (flags And 1) <> 0 Then
            Dim pruef() As Byte = CType(paket.Clone, Byte())
            Array.Clear(pruef, authPos, 12)
            If Not Hmac(pruef, param).Take(12).SequenceEqual(authParam) Then Throw New SnmpAuthenticationException("Answer fails authentication")
        End If
        param.EngineId = engineId : param.EngineBoots = boots : param.EngineTime = zeit : param.Uhr = Stopwatch.StartNew
        Dim scoped() As Byte
        If (flags And 2) <> 0 Then
            scoped = Entschluesseln(l.LiesBytes, param, boots, zeit, privParam)
        Else
            scoped = l.LiesGanz
        End If
        l = New Ber.Leser(scoped)
        l.Kopf() : l.LiesBytes() : l.LiesBytes()
        Return New SnmpV3Packet With {.ScopedPdu = Pdu.Lies(l.LiesGanz)}
    End Function

    Private Function Hmac(ByVal paket() As Byte, ByVal param As SecureAgentParameters) As Byte()
        Dim h As HMAC = If(param.Auth = AuthenticationDigests.SHA1, CType(New HMACSHA1(param.AuthKey), HMAC), New HMACMD5(param.AuthKey))
        Return h.ComputeHash(paket)
    End Function

    Private Function Verschluesseln(ByVal daten() As Byte, ByVal param As SecureAgentParameters, ByVal zeit As Integer, ByRef privParam() As Byte) As Byte()
        Dim salt As Long = Threading.Interlocked.Increment(_salt)
        If param.Priv = PrivacyProtocols.DES OrElse param.Priv = PrivacyProtocols.TripleDES Then
            privParam = BigEndian(param.EngineBoots).Concat(BigEndian(CInt(salt And &H7FFFFFFF))).ToArray
            Using c As SymmetricAlgorithm = Cbc(param, privParam)
                Dim gepolstert(((daten.Length + 7) \ 8) * 8 - 1) As Byte
                daten.CopyTo(gepolstert, 0)
                Return c.CreateEncryptor.TransformFinalBlock(gepolstert, 0, gepolstert.Length)
            End Using
        End If
        privParam = BitConverter.GetBytes(salt).Reverse.ToArray
        Return Cfb(daten, param, BigEndian(param.EngineBoots).Concat(BigEndian(zeit)).Concat(privParam).ToArray, True)
    End Function

    Private Function Entschluesseln(ByVal daten() As Byte, ByVal param As SecureAgentParameters, ByVal boots As Integer, ByVal zeit As Integer, ByVal privParam() As Byte) As Byte()
        If param.Priv = PrivacyProtocols.DES OrElse param.Priv = PrivacyProtocols.TripleDES Then
            Using c As SymmetricAlgorithm = Cbc(param, privParam)
                Return c.CreateDecryptor.TransformFinalBlock(daten, 0, daten.Length)
            End Using
        End If
        Return Cfb(daten, param, BigEndian(boots).Concat(BigEndian(zeit)).Concat(privParam).ToArray, False)
    End Function

    ''' <summary>DES or 3DES in CBC mode; the IV is the pre-IV from the key XOR the salt (RFC 3414 8.1.1).</summary>
    Private Function Cbc(ByVal param As SecureAgentParameters, ByVal salt() As Byte) As SymmetricAlgorithm
        Dim k() As Byte = param.PrivKey
        Dim n As Integer = If(param.Priv = PrivacyProtocols.DES, 8, 24)
        Dim c As SymmetricAlgorithm = If(n = 8, CType(DES.Create, SymmetricAlgorithm), TripleDES.Create)
        c.Mode = CipherMode.CBC : c.Padding = PaddingMode.None
        c.Key = k.Take(n).ToArray
        c.IV = Enumerable.Range(0, 8).Select(Function(i) CByte(k(n + i) Xor salt(i))).ToArray
        Return c
    End Function

    ''' <summary>AES in 128-bit CFB mode (RFC 3826), built on the block cipher.</summary>
    Private Function Cfb(ByVal daten() As Byte, ByVal param As SecureAgentParameters, ByVal iv() As Byte, ByVal verschluesseln As Boolean) As Byte()
        Dim laenge As Integer = If(param.Priv = PrivacyProtocols.AES256, 32, If(param.Priv = PrivacyProtocols.AES192, 24, 16))
        Using a As Aes = Aes.Create
            a.Mode = CipherMode.ECB : a.Padding = PaddingMode.None
            a.Key = param.PrivKey.Take(laenge).ToArray
            Dim enc As ICryptoTransform = a.CreateEncryptor
            Dim r(daten.Length - 1) As Byte
            Dim register() As Byte = iv
            For i As Integer = 0 To daten.Length - 1 Step 16
                Dim strom(15) As Byte
                enc.TransformBlock(register, 0, 16, strom, 0)
                register = New Byte(15) {}
                For j As Integer = 0 To Math.Min(16, daten.Length - i) - 1
                    r(i + j) = daten(i + j) Xor strom(j)
                    register(j) = If(verschluesseln, r(i + j), daten(i + j))
                Next
            Next
            Return r
        End Using
    End Function

    Private Shared Function BigEndian(ByVal wert As Integer) As Byte()
        Return BitConverter.GetBytes(wert).Reverse.ToArray
    End Function
End Class
