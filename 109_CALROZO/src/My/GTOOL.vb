' Provides the application's settings singleton, which saves itself at shutdown in Windows Forms
' builds, and a password-based Rijndael helper in cCrypt. cCrypt derives both the key and the IV
' from the password with Rfc2898DeriveBytes, using the password joined with DefaultIterations as
' salt, so the same password rebuilds the same key and IV for decryption. The string path turns
' text into UTF-16 bytes, encrypts them and stores Base64, and Decrypt reverses each step. Encrypt
' and Decrypt leave their results in instance fields that the two read-only properties return, so
' each property is read after its matching call.
Imports System.IO.MemoryStream
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Namespace My

    ''' <summary>
    ''' Helper class containing property name information for My.Settings.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' The settings property associated with the application (My.Settings).
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.CALROZO.My.MySettings
            Get
                ' Going through Default ensures the shutdown handler is attached before the
                ' instance is handed out.
                Return Global.CALROZO.My.MySettings.Default
            End Get
        End Property
    End Module


    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single instance so that property reads and writes from several
        ''' threads are serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        ''' <summary>
        ''' Becomes True once the Shutdown handler is attached and is tested outside the lock first,
        ''' so later calls skip locking.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saving depends on the application's SaveMySettingsOnExit flag, so with it off,
            ' changes made at run time are not written at exit.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                ' The outer test avoids the lock after the first call, and the inner test stops
                ' two threads that both passed it from attaching the handler twice, which would
                ' save twice.
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Partial Public Class cCrypt


#Region "Declarations"
    ''' <summary>
    ''' Holds the Base64 text from the last Encrypt call.
    ''' </summary>
    Private sEncryptedString As String
    Private sDecryptedString As String
    Private PWD As String
    ''' <summary>
    ''' Salt holds the password only while bEncrypt or bDecrypt runs and is emptied afterwards, IV
    ''' is only ever emptied, and SaltBytes keeps the last salt bytes after a call.
    ''' </summary>
    Private Salt As String
    Private IV As String
    Private SaltBytes() As Byte
#End Region

    Public Function GetRandomString() As String
        ' Static keeps one generator across calls, so quick successive calls do not reseed and
        ' repeat values.
        Static MyRandom As New Random
        Dim RandomValue As Integer
        Dim Temp As Integer

        While RandomValue = 0
            ' Next(255) yields 0 to 254, and only 33 to 126, printable ASCII without space, ends
            ' the loop; 65, for example, returns "A".
            Temp = MyRandom.Next(255)
            If Temp > 32 And Temp < 127 Then RandomValue = Temp
        End While
        Return ChrW(RandomValue)
    End Function
    Public Function GETP(ByVal pass As String, ByVal Iteration As Integer) As String
        ' Smaller counts are raised, so GETP(p, 50) derives with 100 rounds.
        If Iteration < 100 Then Iteration = 100

        Dim pb() As Byte = {}
        Dim salt2 As String
        salt2 = String.Concat(pass, DefaultIterations)
        Dim passSalt() As Byte = System.Text.Encoding.ASCII.GetBytes(salt2)

        Dim pdb As System.Security.Cryptography.Rfc2898DeriveBytes = _
           New System.Security.Cryptography.Rfc2898DeriveBytes( _
              pass, passSalt, Iteration)
        ' The 64 derived bytes are decoded as UTF-16 into a 32-character string that may hold
        ' unprintable characters.
        pb = pdb.GetBytes(64)

        Return ByteArrayToTextString(pb)
    End Function
    ''' <summary>
    ''' Makes Iteration+1 passes, copying one byte per pass while the index is inside the array and
    ''' the whole array on each later pass; {1,2} with Iteration 3 gives {1,2,1,2,1,2,0}.
    ''' </summary>
    Private Function CombiaryBytes(ByRef MyByte() As Byte, Iteration As Integer) As Byte()
        Dim MyByteFound() As Byte = {}


        For iItera As Integer = 0 To Iteration
            If iItera > UBound(MyByte) Then
                For Iitem = 0 To UBound(MyByte)
                    ReDim Preserve MyByteFound(UBound(MyByteFound) + 1)
                    MyByteFound(UBound(MyByteFound)) = MyByte(Iitem)
                Next Iitem
            Else
                ReDim Preserve MyByteFound(UBound(MyByteFound) + 1)
                MyByteFound(UBound(MyByteFound)) = MyByte(iItera)
            End If

        Next
        ' A zero always ends the result, so an empty array or a negative Iteration yields {0}.
        ReDim Preserve MyByteFound(UBound(MyByteFound) + 1)
        MyByteFound(UBound(MyByteFound)) = 0
        CombiaryBytes = MyByteFound
    End Function

    Public Function bEncrypt(ByRef Data() As Byte, Pd As String) As Byte()
        Dim sstrPass As String = Pd
        Salt = Pd
        sstrPass = String.Concat(sstrPass, DefaultIterations)
        SaltBytes = System.Text.Encoding.ASCII.GetBytes(sstrPass)

        ' bDecrypt builds the same salt and round count, which is what lets it reproduce the key
        ' and IV.
        Dim pdb As New System.Security.Cryptography.Rfc2898DeriveBytes(Pd, SaltBytes, DefaultIterations)

        Dim oSM As System.IO.MemoryStream
        Dim oCStream As System.Security.Cryptography.CryptoStream
        Dim [oR] As System.Security.Cryptography.RijndaelManaged
        Dim bResult As Byte()
        Dim bEncrypted() As Byte

        Try
            [oR] = New System.Security.Cryptography.RijndaelManaged()

            oSM = New System.IO.MemoryStream(&H400) ' 1Kb
            [oR].BlockSize = 128
            ' The key, 32 bytes at the default 256-bit key size, is drawn before the 16-byte IV
            ' from one derivation stream; bDecrypt draws in the same order, and swapping them
            ' would change both values.
            [oR].Key = pdb.GetBytes([oR].KeySize \ 8)
            [oR].IV = pdb.GetBytes([oR].BlockSize \ 8)
            oCStream = New System.Security.Cryptography.CryptoStream(oSM, _
                             [oR].CreateEncryptor, _
                             Security.Cryptography.CryptoStreamMode.Write)

            oCStream.Write(Data, 0, Data.Length)
            ' FlushFinalBlock pads and writes the last block, so 10 input bytes become 16 and 16
            ' become 32; without it the final block is lost.
            oCStream.FlushFinalBlock()
            bEncrypted = oSM.ToArray
            oCStream.Close()
            Salt = ""
            IV = ""
            bEncrypt = bEncrypted

        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message starts with the method
            ' name.
            Throw New Exception("Fehler: bEncrypt - " & ex.Message)
        End Try
    End Function
    Public Function bDecrypt(ByRef Data() As Byte, Pd As String) As Byte()
        Dim sstrPass As String = Pd
        Salt = Pd

        sstrPass = String.Concat(sstrPass, DefaultIterations)
        SaltBytes = System.Text.Encoding.ASCII.GetBytes(sstrPass)

        Dim Pdb As New System.Security.Cryptography.Rfc2898DeriveBytes(Pd, SaltBytes, DefaultIterations)

        Dim oSM As System.IO.MemoryStream
        Dim oCStream As System.Security.Cryptography.CryptoStream
        Dim [oR] As System.Security.Cryptography.RijndaelManaged
        Dim bResult As Byte()
        Dim bDecrypted() As Byte


        Try
            [oR] = New System.Security.Cryptography.RijndaelManaged
            oSM = New System.IO.MemoryStream(&H400) ' 1Kb
            [oR].BlockSize = 128
            [oR].Key = Pdb.GetBytes([oR].KeySize \ 8)
            [oR].IV = Pdb.GetBytes([oR].BlockSize \ 8)
            oCStream = New System.Security.Cryptography.CryptoStream(oSM, _
                             [oR].CreateDecryptor, _
                             Security.Cryptography.CryptoStreamMode.Write)

            oCStream.Write(Data, 0, Data.Length)
            ' Here the padding is removed; a wrong password or altered data usually fails that
            ' check and arrives as the wrapped exception.
            oCStream.FlushFinalBlock()
            bDecrypted = oSM.ToArray
            oCStream.Close()
            Salt = ""
            IV = ""
            bDecrypt = bDecrypted
        Catch ex As Exception
            Throw New Exception("Fehler: bDecrypt - " & ex.Message)
        End Try
    End Function

    Public Sub Encrypt(ByVal DecryptedString As String, Pd As String)
        Dim EncryptedData() As Byte
        Dim ToEncrypt() As Byte
        ' UTF-16 turns "Ab" into 4 bytes; Decrypt decodes with the same encoding.
        ToEncrypt = TextStringToByteArray(DecryptedString)
        EncryptedData = bEncrypt(ToEncrypt, Pd)
        sEncryptedString = ByteArrayToString(EncryptedData)
    End Sub
    Public Sub Decrypt(ByVal EncryptedString As String, Pd As String)
        Dim DecryptedData() As Byte
        Dim ToDecrypt() As Byte
        ' Input must be Base64 as Encrypt produces it, or FromBase64String throws FormatException
        ' before any decryption.
        ToDecrypt = System.Convert.FromBase64String(EncryptedString)
        DecryptedData = bDecrypt(ToDecrypt, Pd)
        sDecryptedString = ByteArrayToTextString(DecryptedData)
    End Sub
    Public ReadOnly Property EncryptedString() As String
        Get
            Return sEncryptedString
        End Get
    End Property
    Public ReadOnly Property DecryptedString() As String
        Get
            Return sDecryptedString
        End Get
    End Property

    Public Function StringToByteArray(ByRef str As String) As Byte()
        ' ASCII turns characters outside its range into "?", so unlike TextStringToByteArray this
        ' does not round-trip such text.
        Dim enc As New System.Text.ASCIIEncoding
        Return enc.GetBytes(str)
    End Function
    Public Function ByteArrayToString(ByRef Barr() As Byte) As String
        ByteArrayToString = System.Convert.ToBase64String(Barr)
    End Function
    Public Function TextStringToByteArray(ByRef str As String) As Byte()   ' [2008-11-18]
        Return System.Text.Encoding.Unicode.GetBytes(str)
    End Function

    Public Function ByteArrayToTextString(ByRef Barr() As Byte, Optional ByVal Offset As Integer = -1, Optional ByVal Length As Integer = -1) As String   ' [2008-11-18]
        ' Negative values select the defaults of offset 0 and the rest of the array, so 10 bytes
        ' with Offset 2 decode 8 bytes into 4 characters.
        If Offset < 0 Then Offset = 0
        If Length < 0 Then Length = Barr.Length - Offset
        Return System.Text.Encoding.Unicode.GetString(Barr, Offset, Length)
    End Function

End Class
