Imports System.Security.Cryptography
''' <summary>
''' Generic Encryption and Decryption class.
''' </summary>
Public Class cCrypt
    ' Private instance variables
    Private EncryptedString_, DecryptedString_ As String
    Private SK, SU, SA As String
    Private GU() As Byte


    Public Function GetRandomString() As String
        Return "0"
    End Function
    Function GETP(ByVal pass As String, ByVal Iteration As Integer) As String

        Return pass

    End Function


    Private Function Get16Bytes(ByRef SourceBytes() As Byte, ByVal Offset As Integer) As Byte()
        Dim KeyBytes(7) As Byte
        Dim NewKeyBytes(7) As Byte
        Array.Copy(SourceBytes, Offset Mod SourceBytes.Length, KeyBytes, 0, 8)
        KeyBytes(0) = KeyBytes(0) Xor (Offset \ SourceBytes.Length)
        Dim i, Index As Integer
        For Index = 1 To 7
            KeyBytes(Index) = KeyBytes(Index) Xor (KeyBytes(Index - 1) + KeyBytes(7 - Index)) Xor ((KeyBytes(0) + Index) And &HFF)
        Next
        For i = 0 To 7
            Index = KeyBytes(i) And &H7
            NewKeyBytes(Index) = KeyBytes(i)
        Next
        Return NewKeyBytes
    End Function
    ''' <summary>
    ''' Encrypts string
    ''' </summary>
    ''' <param name="Data">string to encrypt</param>
    Public Function bEncrypt(ByRef Data() As Byte, ByVal Pd As String) As Byte()

        Return Data

    End Function

    ''' <summary>
    ''' Decrypts the string.
    ''' </summary>
    ''' <param name="Data">string to decrypt</param>
    Public Function bDecrypt(ByRef Data() As Byte, ByVal Pd As String) As Byte()

        Return Data

    End Function

    ''' <summary>
    ''' Encrypts string
    ''' </summary>
    ''' <param name="DecryptedString">string to encrypt</param>
    Public Sub Encrypt(ByVal DecryptedString As String, ByVal Pd As String)
        Dim EncryptedByteArray(), DecryptedByteArray() As Byte

        DecryptedByteArray = TextStringToByteArray(DecryptedString)

        EncryptedByteArray = bEncrypt(DecryptedByteArray, Pd)

        EncryptedString_ = ByteArrayToString(EncryptedByteArray)
    End Sub


    ''' <summary>
    ''' Decrypts the string.
    ''' </summary>
    ''' <param name="EncryptedString">string to decrypt</param>
    Public Sub Decrypt(ByVal EncryptedString As String, ByVal Pd As String)
        Dim EncryptedByteArray(), DecryptedByteArray() As Byte

        EncryptedByteArray = StringToByteArray(EncryptedString)

        DecryptedByteArray = bDecrypt(EncryptedByteArray, Pd)

        DecryptedString_ = ByteArrayToTextString(DecryptedByteArray)
    End Sub


    ''' <summary>
    ''' store encrypted string
    ''' </summary>
    ''' <returns>encryted string</returns>
    Public ReadOnly Property EncryptedString() As String
        Get
            Return EncryptedString_
        End Get
    End Property

    ''' <summary>
    ''' store decrypted string
    ''' </summary>
    ''' <returns>decrypted string</returns>
    Public ReadOnly Property DecryptedString() As String
        Get
            Return DecryptedString_
        End Get
    End Property

    ''' <summary>
    ''' Converts string representation of hex numbers to byte array
    ''' </summary>
    ''' <param name="str">string</param>
    ''' <returns>byte array</returns>
    Public Function StringToByteArray(ByRef str As String) As Byte()
        Dim i, iHex As Integer, b(str.Length \ 2 - 1) As Byte
        For i = 0 To str.Length - 2 Step 2
            ' rebuild two hex digit
            iHex = CInt("&H" + str.Substring(i, 2))
            b(i \ 2) = iHex
        Next
        Return b
    End Function

    ''' <summary>
    ''' Converts byte array to string representation of hex numbers
    ''' </summary>
    ''' <param name="Barr">byte array</param>
    ''' <returns>string</returns>
    Public Function ByteArrayToString(ByRef Barr() As Byte) As String
        Dim str As String
        str = BitConverter.ToString(Barr)
        Return str.Replace("-", "")
    End Function

    ''' <summary>
    ''' Converts string to byte array
    ''' </summary>
    ''' <param name="str">string</param>
    ''' <returns>byte array</returns>
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Dim b(str.Length - 1) As Byte

        For i As Integer = 0 To str.Length - 1
            ' system does not like char as integer and byte, so convert to short first
            b(i) = CByte(CShort(Asc(str.Chars(i))))
        Next

        Return b
    End Function

    ''' <summary>
    ''' Converts byte array to string
    ''' </summary>
    ''' <param name="Barr">byte array</param>
    ''' <param name="Offset">start of convertion between 0 and number of element in the array</param>
    ''' <param name="Length">number of elements to be converted </param>
    ''' <returns>string</returns>
    Public Function ByteArrayToTextString(ByRef Barr() As Byte, Optional ByVal Offset As Integer = -1, Optional ByVal Length As Integer = -1) As String
        Dim str As String
        Dim i, Len As Integer
        If Offset < 0 Then Offset = 0
        If Length < 0 Then Length = Barr.Length
        Len = Offset + Length - 1
        If Len >= Barr.Length Then Len = Barr.Length - 1
        For i = Offset To Len
            str &= Chr(CInt(Barr(i)))
        Next

        Return str
    End Function
End Class
