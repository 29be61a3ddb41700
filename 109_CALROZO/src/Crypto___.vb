' Provides password-based encryption and decryption of byte arrays as shared functions. These
' functions forward to the Crypto class's AESEncrypt, AESDecrypt, Encrypt and Decrypt methods. The
' string-password overloads first turn the text into bytes through CALROZO.Tools.GetBytes. The
' class cannot be instantiated, so callers reach it only through its shared members. A private
' nested class declares CryptoAPI entry points twice with identical signatures, once against
' Advapi32 for desktop Windows and once against coredll for Windows CE. It also declares
' error-lookup helpers for both platforms.
Option Explicit On
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Crypto___

#Region " Falls der Bloeder Compiler meinen sollte, klagen zu muessen:  Private Con structor !! "
    ''' <summary>
    ''' Private so no instance can be created from outside; every member is Shared, so none is
    ''' needed.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Pub lic (Static  Function  )  En crypt "
    ''' <summary>
    ''' Byte-password overload with no checks of its own: null or empty input is handled entirely by
    ''' Crypto.AESEncrypt.
    ''' </summary>
    Public Shared Function Encrypt(ByVal password() As Byte, ByVal data() As Byte) As Byte()
        Return Crypto.AESEncrypt(password, data)
    End Function
#End Region

#Region " Pub lic (Static  Function  )  Dec rypt "
    ''' <summary>
    ''' Counterpart of the byte-password Encrypt; the same password bytes must be passed here to
    ''' reverse its output, since Crypto.AESDecrypt does the work.
    ''' </summary>
    Public Shared Function Decrypt(ByVal password() As Byte, ByVal data() As Byte) As Byte()
        Return Crypto.AESDecrypt(password, data)
    End Function
#End Region

#Region " Pub lic (Static  Function  )  En crypt "
    ''' <summary>
    ''' Calls Crypto.Encrypt, not this class's byte overload, so the result depends on that method
    ''' rather than on AESEncrypt directly.
    ''' </summary>
    Public Shared Function Encrypt(ByVal password As String, ByVal data() As Byte) As Byte()
        Return Crypto.Encrypt(CALROZO.Tools.GetBytes(password), data)
    End Function
#End Region

#Region " Pub lic (Static  Function  )  Dec rypt "
    ''' <summary>
    ''' Mirrors the string Encrypt: same GetBytes conversion, then Crypto.Decrypt.
    ''' </summary>
    Public Shared Function Decrypt(ByVal passphrase As String, ByVal data() As Byte) As Byte()
        Return Crypto.Decrypt(CALROZO.Tools.GetBytes(passphrase), data)
    End Function
#End Region

    ''' <summary>
    ''' Private and nested, so these declarations are reachable only inside Crypto___. Each variant
    ''' pair must be chosen per platform, because P/Invoke loads the named library on first call and
    ''' throws DllNotFoundException where it is absent.
    ''' </summary>
    Private Class NativeCryptoApi
        ''' <summary>
        ''' Shared ReadOnly rather than Const, so the values are set once at type initialisation and
        ''' read at run time; all are Integer, the type the native algorithm and flag parameters
        ''' take.
        ''' </summary>
        Public Shared ReadOnly KeyFlagA As Integer = 32771
        Public Shared ReadOnly KeyFlagB As Integer = 26113
        Public Shared ReadOnly KeyFlagC As Integer = 26114
        Public Shared ReadOnly KeyFlagD As Integer = 26625

        ''' <summary>
        ''' hProv is ByRef because the native call writes the new provider handle into it. That
        ''' handle feeds the hash, key and release calls and is released with the variant from the
        ''' same library.
        ''' </summary>
        <DllImport("coredll.dll", EntryPoint:="CryptAcquireContext")>
        Private Shared Function AcquireContextCE(ByRef hProv As IntPtr, ByVal container As String, ByVal provider As String, ByVal provType As Integer, ByVal flags As Integer) As Boolean
        End Function

        <DllImport("Advapi32.DLL", EntryPoint:="CryptAcquireContext")>
        Private Shared Function AcquireContextDesktop(ByRef hProv As IntPtr, ByVal container As String, ByVal provider As String, ByVal provType As Integer, ByVal flags As Integer) As Boolean
        End Function

        <DllImport("Advapi32.DLL", EntryPoint:="CryptReleaseContext")>
        Private Shared Function ReleaseContextDesktop(ByVal hProv As IntPtr, ByVal flags As Integer) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptReleaseContext")>
        Private Shared Function ReleaseContextCE(ByVal hProv As IntPtr, ByVal flags As Integer) As Boolean
        End Function

        ''' <summary>
        ''' hBaseData is a hash handle from CreateHash that has already been fed the password
        ''' through HashData; the derived key handle comes back in hKey.
        ''' </summary>
        <DllImport("Advapi32.DLL", EntryPoint:="CryptDeriveKey")>
        Private Shared Function DeriveKeyDesktop(ByVal hProv As IntPtr, ByVal algId As Integer, ByVal hBaseData As IntPtr, ByVal flags As Integer, ByRef hKey As IntPtr) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptDeriveKey")>
        Private Shared Function DeriveKeyCE(ByVal hProv As IntPtr, ByVal algId As Integer, ByVal hBaseData As IntPtr, ByVal flags As Integer, ByRef hKey As IntPtr) As Boolean
        End Function

        <DllImport("Advapi32.DLL", EntryPoint:="CryptCreateHash")>
        Private Shared Function CreateHashDesktop(ByVal hProv As IntPtr, ByVal algId As Integer, ByVal hKey As IntPtr, ByVal flags As Integer, ByRef hHash As IntPtr) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptCreateHash")>
        Private Shared Function CreateHashCE(ByVal hProv As IntPtr, ByVal algId As Integer, ByVal hKey As IntPtr, ByVal flags As Integer, ByRef hHash As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' dataLen is the number of bytes of data to hash, so a prefix of a larger array can be
        ''' hashed.
        ''' </summary>
        <DllImport("Advapi32.DLL", EntryPoint:="CryptHashData")>
        Private Shared Function HashDataDesktop(ByVal hHash As IntPtr, ByVal data() As Byte, ByVal dataLen As Integer, ByVal flags As Integer) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptHashData")>
        Private Shared Function HashDataCE(ByVal hHash As IntPtr, ByVal data() As Byte, ByVal dataLen As Integer, ByVal flags As Integer) As Boolean
        End Function

        ''' <summary>
        ''' dataLen is in and out: plaintext length on entry, ciphertext length on return, with
        ''' bufLen the capacity of data. With final True the last block is padded, so 10 bytes under
        ''' a 16-byte block grow to 16 and need bufLen of at least 16.
        ''' </summary>
        <DllImport("Advapi32.DLL", EntryPoint:="CryptEncrypt")>
        Private Shared Function EncryptDesktop(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal final As Boolean, ByVal flags As Integer, ByVal data() As Byte, ByRef dataLen As Integer, ByVal bufLen As Integer) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptEncrypt")>
        Private Shared Function EncryptCE(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal final As Boolean, ByVal flags As Integer, ByVal data() As Byte, ByRef dataLen As Integer, ByVal bufLen As Integer) As Boolean
        End Function

        ''' <summary>
        ''' Decrypts in place with no capacity argument, since output never exceeds input; dataLen
        ''' returns the plaintext length after padding is removed.
        ''' </summary>
        <DllImport("Advapi32.DLL", EntryPoint:="CryptDecrypt")>
        Private Shared Function DecryptDesktop(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal final As Boolean, ByVal flags As Integer, ByVal data() As Byte, ByRef dataLen As Integer) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptDecrypt")>
        Private Shared Function DecryptCE(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal final As Boolean, ByVal flags As Integer, ByVal data() As Byte, ByRef dataLen As Integer) As Boolean
        End Function

        ''' <summary>
        ''' Hash and key handles must be destroyed before their provider context is released.
        ''' </summary>
        <DllImport("Advapi32.DLL", EntryPoint:="CryptDestroyHash")>
        Private Shared Function DestroyHashDesktop(ByVal hHash As IntPtr) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptDestroyHash")>
        Private Shared Function DestroyHashCE(ByVal hHash As IntPtr) As Boolean
        End Function

        <DllImport("Advapi32.DLL", EntryPoint:="CryptDestroyKey")>
        Private Shared Function DestroyKeyDesktop(ByVal hKey As IntPtr) As Boolean
        End Function

        <DllImport("coredll.dll", EntryPoint:="CryptDestroyKey")>
        Private Shared Function DestroyKeyCE(ByVal hKey As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' The suffix 2 marks the coredll versions of the error helpers.
        ''' </summary>
        <DllImport("kernel32.dll", EntryPoint:="GetLastError")>
        Public Shared Function GetLastError() As Integer
        End Function

        <DllImport("coredll.dll", EntryPoint:="GetLastError")>
        Public Shared Function GetLastError2() As Integer
        End Function

        ''' <summary>
        ''' buffer receives the message text and needs capacity for size characters; arguments fills
        ''' insert sequences in the message.
        ''' </summary>
        <DllImport("kernel32.dll", EntryPoint:="FormatMessage")>
        Public Shared Function FormatMessage(ByVal flags As Integer, ByVal source As String, ByVal messageId As Integer, ByVal languageId As Integer, ByVal buffer As StringBuilder, ByVal size As Integer, ByVal arguments() As String) As Integer
        End Function

        <DllImport("coredll.dll", EntryPoint:="FormatMessage")>
        Public Shared Function FormatMessage2(ByVal flags As Integer, ByVal source As String, ByVal messageId As Integer, ByVal languageId As Integer, ByVal buffer As StringBuilder, ByVal size As Integer, ByVal arguments() As String) As Integer
        End Function
    End Class

End Class
