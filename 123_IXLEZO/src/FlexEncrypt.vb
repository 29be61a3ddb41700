#Region ""

''' <summary>
''' Platform-invoke declarations for the native encryption library, kept in a Module so callers use
''' them without an instance. The bodies stay empty because DllImport supplies the implementation.
''' The library is only loaded on the first call, so a missing DLL surfaces then as
''' DllNotFoundException, not at startup. Cdecl must match the native exports, or the stack is left
''' unbalanced after each call. Results come back as Byte status codes, not exceptions, so callers
''' must check them. The output arrays enc_data and decrypt_data must be allocated by the caller
''' before the call, with room from the given offset, because native code writes into them and
''' reports the written byte count through the Out length. AES-256 expects a 32-byte key and CBC a
''' 16-byte IV.
''' </summary>
Module FlexEncrypt

    ''' ===========================================================
    ''' ====   The FlexEncrypt Class   ============================
    ''' ===========================================================

    ''' <summary>
    ''' Activate the license of the FlexC_Encrypt.dll
    ''' </summary>
    ''' <param name="license_filepath">filepath to the FlexC_ encrypt.dll license file</param>
    ''' <param name="username">username of the FlexC_Encrypt.dll</param>
    ''' <param name="password">password of the FlexC_Encrypt.dll</param>
    ''' <returns>0 = successfully activated, 1 = cannot activate due to invalid license info, 2 = cannot activate the deactivated FlexC_Encrypt.dll library</returns>
    <System.Runtime.InteropServices.DllImport("FlexC_Encryption.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function activate_dll(ByVal license_filepath As Char(), ByVal username As Char(), ByVal password As Char()) As Byte
    End Function

    ''' <summary>
    ''' Check if the FlexC_Encrypt.dll is already activated
    ''' </summary>
    ''' <returns>0 = dll not activated, 1 = dll is activated.</returns>
    <System.Runtime.InteropServices.DllImport("FlexC_Encryption.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function check_dll_activated() As Byte
    End Function

    ''' <summary>
    ''' Calculates the secure_commission_id according to the specified encryption IV and the ATP specified SECURE_COMMISSION_ID_MIN
    ''' </summary>
    ''' <returns>The secure_commission_id</returns>
    <System.Runtime.InteropServices.DllImport("FlexC_Encryption.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function calc_secure_commission_id(ByVal enc_iv As Byte(), ByVal enc_iv_length As Byte, ByVal atp_secure_commission_id_min As UInteger) As UInteger
    End Function


    ''' <summary>
    ''' Encrypts the specified unencrypted data with the given AES-256-CBC key and initialization vector
    ''' </summary>
    ''' <param name="enc_key_bin">binary encryption key</param>
    ''' <param name="enc_iv_bin">binary encryption initialization vector</param>
    ''' <param name="unenc_data">unencrypted data</param>
    ''' <param name="unenc_offset">offset of the unencrypted data</param>
    ''' <param name="unenc_len">length of the unencrypted data</param>
    ''' <param name="enc_data">encrypted data</param>
    ''' <param name="enc_offset">offset of the encrypted data</param>
    ''' <param name="enc_len">length of the encrypted data</param>
    <System.Runtime.InteropServices.DllImport("FlexC_Encryption.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function aes256_cbc_encrypt_message(ByVal enc_key_bin() As Byte, ByVal enc_iv_bin() As Byte,
                                        ByVal unenc_data() As Byte, ByVal unenc_offset As Integer, ByVal unenc_len As Integer,
                                        ByVal enc_data() As Byte, ByVal enc_offset As Integer, <System.Runtime.InteropServices.Out()> ByRef enc_len As Integer) As Byte
    End Function

    ''' <summary>
    ''' Decrypts the specified unencrypted data with the given AES-256-CBC key and initialization vector
    ''' </summary>
    ''' <param name="enc_key_bin">binary encryption key</param>
    ''' <param name="enc_iv_bin">binary encryption initialization vector</param>
    ''' <param name="enc_data">encrypted data</param>
    ''' <param name="enc_offset">offset of the encrypted data</param>
    ''' <param name="enc_len">length of the encrypted data</param>
    ''' <param name="decrypt_data">decrypted/unencrypted data</param>
    ''' <param name="decrypt_offset">offset of the decrypted data</param>
    ''' <param name="decrypt_len">length of the decrypted data</param>
    <System.Runtime.InteropServices.DllImport("FlexC_Encryption.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function aes256_cbc_decrypt_message(ByVal enc_key_bin() As Byte, ByVal enc_iv_bin() As Byte,
                                        ByVal enc_data() As Byte, ByVal enc_offset As Integer, ByVal enc_len As Integer,
                                        ByVal decrypt_data() As Byte, ByVal decrypt_offset As Integer, <System.Runtime.InteropServices.Out()> ByRef decrypt_len As Integer) As Byte
    End Function

End Module
#End Region
