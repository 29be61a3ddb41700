' Wraps TripleDESCryptoServiceProvider with a key and IV fixed at construction. The byte overloads
' encrypt and decrypt raw arrays, and the string overloads add UTF-8 and Base64 conversion around
' the same step. Each call creates a fresh encryptor or decryptor and hands it to Transform, which
' runs the input through a CryptoStream into memory.
Imports System.Text
Imports System.Security.Cryptography

Public Class cla3desVerschlüsselung
    Private des As TripleDESCryptoServiceProvider
    Private utf8 As UTF8Encoding
    Private desKey() As Byte
    Private desIV() As Byte
    ''' <summary>
    ''' The key must be a valid TripleDES length (16 or 24 bytes) and the IV 8 bytes. Otherwise
    ''' CreateEncryptor and CreateDecryptor throw.
    ''' </summary>
    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        Me.des = New TripleDESCryptoServiceProvider()
        Me.utf8 = New UTF8Encoding()
        Me.desKey = key
        Me.desIV = iv
    End Sub
    Public Function Encrypt(ByVal input() As Byte) As Byte()
        Return Me.Transform(input, _
            Me.des.CreateEncryptor(Me.desKey, Me.desIV))
    End Function
    Public Function Decrypt(ByVal input() As Byte) As Byte()
        Return Me.Transform(input, _
            Me.des.CreateDecryptor(Me.desKey, Me.desIV))
    End Function
    Public Function Encrypt(ByVal text As String) As String
        Dim input() As Byte
        input = Me.utf8.GetBytes(text)
        Return Convert.ToBase64String(Me.Transform(input, _
            Me.des.CreateEncryptor(Me.desKey, Me.desIV)))
    End Function
    ''' <summary>
    ''' Throws on input that is not Base64, and on a wrong key, IV or padding.
    ''' </summary>
    Public Function Decrypt(ByVal text As String) As String
        Dim input() As Byte
        input = Convert.FromBase64String(text)
        Return Me.utf8.GetString(Me.Transform(input, _
            Me.des.CreateDecryptor(Me.desKey, Me.desIV)))
    End Function

    Private Function Transform(ByVal input() As Byte, _
        ByVal CryptoTransform As ICryptoTransform) As Byte()
        Dim memStream As System.IO.MemoryStream
        Dim cryptStream As CryptoStream

        memStream = New System.IO.MemoryStream()
        cryptStream = New CryptoStream(memStream, _
            CryptoTransform, CryptoStreamMode.Write)
        cryptStream.Write(input, 0, input.Length)
        ' Writes the final padded block. Without it, the last block would be missing from the
        ' output.
        cryptStream.FlushFinalBlock()

        memStream.Position = 0
        ' VB array bounds are inclusive, so Length-1 gives exactly Length bytes.
        Dim result(CInt(memStream.Length - 1)) As Byte
        memStream.Read(result, 0, result.Length)

        memStream.Close()
        cryptStream.Close()
        Return result
    End Function
End Class
