' Reads, writes and deletes registry values below the root handle held in hkeyHive, on Windows CE
' or on desktop Windows. Each public method goes through private wrappers that test the running
' platform on every call and forward to the matching native import, from CoreDll on CE or Advapi32
' elsewhere. Reads and writes share one order: open the subkey with RegCreateKeyEx into the shared
' hkeyCurrent field, query or set one value, then close that handle. The Boolean overloads are
' built on the Integer ones, so flags are stored as DWORDs, and every method returns True only
' when each native call it made returned 0.
Imports System.Runtime.InteropServices

Friend Module ModRegistry

    ''' <summary>
    ''' Registry data type codes. REG_DWORD_LITTLE_ENDIAN has the same value 4 as REG_DWORD, so the
    ''' two names compare equal.
    ''' </summary>
    Public Enum REGTYPE
        REG_NONE = 0
        REG_SZ = 1
        REG_EXPAND_SZ = 2
        REG_BINARY = 3
        REG_DWORD = 4
        REG_DWORD_LITTLE_ENDIAN = 4
        REG_DWORD_BIG_ENDIAN = 5
        REG_LINK = 6
        REG_MULTI_SZ = 7
        REG_RESOURCE_LIST = 8
    End Enum

    ''' <summary>
    ''' Disposition written back by RegCreateKeyEx, telling whether the subkey was newly created or
    ''' already existed.
    ''' </summary>
    Public Enum REGDISP
        REG_CREATED_NEW_KEY = &H1
        REG_OPENED_EXISTING_KEY = &H2
    End Enum

    ''' <summary>
    ''' Predefined root-key handles. The hex literals have the high bit set, so each one is a
    ''' negative Integer; for example, HKEY_CURRENT_USER is -2147483647.
    ''' </summary>
    Public Enum HKEY As Integer
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_PERFORMANCE_TEXT = &H80000050
        HKEY_PERFORMANCE_NLSTEXT = &H80000060
        HKEY_CURRENT_CONFIG = &H80000005
    End Enum

    ''' <summary>
    ''' Root handle that every open and every delete is relative to; the key names passed to the
    ''' public methods are paths beneath it.
    ''' </summary>
    Private hkeyHive As IntPtr
    Private iType As REGTYPE
    ''' <summary>
    ''' Handle of the subkey opened by the method now running. Every path that opens it calls
    ''' RegCloseKey on it before that method returns.
    ''' </summary>
    Private hkeyCurrent As IntPtr
    ''' <summary>
    ''' Status of the most recent native call. 0 means success, and any other value is the error
    ''' code returned by the registry API.
    ''' </summary>
    Private intReturn As Integer
    Private cbData As Integer
    Private regdispResult As REGDISP

    ''' <summary>
    ''' Size for string reads. It is used both as the StringBuilder capacity in characters and as
    ''' the byte count handed to the query.
    ''' </summary>
    Private Const cbMAX As Integer = 255
    ''' <summary>
    ''' Access masks passed as samDesired when a subkey is opened for reading or for writing.
    ''' </summary>
    Private Const KEY_READ As Integer = &H20019
    Private Const KEY_WRITE As Integer = &H20006
#Region " API Declarations "

    ''' <summary>
    ''' Each native function is declared once from CoreDll for Windows CE and once from Advapi32 for
    ''' desktop Windows, with the real export name given in Alias. A Declare is bound only when it
    ''' is first called, so the library of the other platform is never loaded.
    ''' </summary>
    Private Declare Function WinCe_RegCloseKey Lib "CoreDLL.DLL" Alias "RegCloseKey" ( _
        ByVal hKey As IntPtr) As Integer
    Private Declare Function Win32_RegCloseKey Lib "Advapi32.DLL" Alias "RegCloseKey" ( _
       ByVal hKey As IntPtr) As Integer

    Private Declare Function WinCE_RegCreateKeyEx Lib "CoreDll.dll" Alias "RegCreateKeyEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String, _
        ByVal Reserved As Integer, _
        ByVal lpClass As String, _
        ByVal dwOptions As Integer, _
        ByVal samDesired As Integer, _
        ByVal lpSecurityAttributes As IntPtr, _
        ByRef phkResult As IntPtr, _
        ByRef lpdwDisposition As REGDISP) As Integer

    Private Declare Function Win32_RegCreateKeyEx Lib "Advapi32.Dll" Alias "RegCreateKeyEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String, _
        ByVal Reserved As Integer, _
        ByVal lpClass As String, _
        ByVal dwOptions As Integer, _
        ByVal samDesired As Integer, _
        ByVal lpSecurityAttributes As IntPtr, _
        ByRef phkResult As IntPtr, _
        ByRef lpdwDisposition As REGDISP) As Integer

    Private Declare Function WinCE_RegDeleteKey Lib "CoreDll.dll" Alias "RegDeleteKey" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String) As Integer

    Private Declare Function Win32_RegDeleteKey Lib "Advapi32.Dll" Alias "RegDeleteKey" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String) As Integer

    ''' <summary>
    ''' The three query shapes differ only in how the data buffer is passed. It goes as a raw
    ''' pointer, as a StringBuilder the marshaller fills with text, or as an Integer passed ByRef so
    ''' a DWORD lands directly in the caller's variable.
    ''' </summary>
    Private Declare Function WinCE_RegQueryValueEx Lib "CoreDll.dll" Alias "RegQueryValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByRef lpType As REGTYPE, _
        ByVal iptrData As IntPtr, _
        ByRef lpcbData As Integer) As Integer

    Private Declare Function Win32_RegQueryValueEx Lib "Advapi32.Dll" Alias "RegQueryValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByRef lpType As REGTYPE, _
        ByVal iptrData As IntPtr, _
        ByRef lpcbData As Integer) As Integer
    Private Declare Function WinCE_RegQueryValueEx Lib "CoreDll.dll" Alias "RegQueryValueEx" ( _
      ByVal hKey As IntPtr, _
      ByVal lpValueName As String, _
      ByVal Res1 As Integer, _
      ByRef lpType As REGTYPE, _
      ByVal strData As System.Text.StringBuilder, _
      ByRef lpcbData As Integer) As Integer
    Private Declare Function Win32_RegQueryValueEx Lib "Advapi32.DLL" Alias "RegQueryValueEx" ( _
     ByVal hKey As IntPtr, _
     ByVal lpValueName As String, _
     ByVal Res1 As Integer, _
     ByRef lpType As REGTYPE, _
     ByVal strData As System.Text.StringBuilder, _
     ByRef lpcbData As Integer) As Integer
    Private Declare Function WinCE_RegQueryValueEx Lib "CoreDll.dll" Alias "RegQueryValueEx" ( _
      ByVal hKey As IntPtr, _
      ByVal lpValueName As String, _
      ByVal Res1 As Integer, _
      ByRef lpType As REGTYPE, _
      ByRef piData As Integer, _
      ByRef lpcbData As Integer) As Integer

    Private Declare Function Win32_RegQueryValueEx Lib "Advapi32.DLL" Alias "RegQueryValueEx" ( _
      ByVal hKey As IntPtr, _
      ByVal lpValueName As String, _
      ByVal Res1 As Integer, _
      ByRef lpType As REGTYPE, _
      ByRef piData As Integer, _
      ByRef lpcbData As Integer) As Integer

    Private Declare Function RegReplaceKey Lib "CoreDll.dll" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String, _
        ByVal lpNewFile As String, _
        ByVal lpOldFile As String) As Integer

    Private Declare Function RegRestoreKey Lib "CoreDll.dll" ( _
        ByVal hKey As IntPtr, _
        ByVal lpFile As String, _
        ByVal dwFlags As Integer) As Integer

    Private Declare Function RegSaveKey Lib "CoreDll.dll" ( _
        ByVal hKey As IntPtr, _
        ByVal lpFile As String, _
        ByVal lpSecurityAttributes As IntPtr) As Integer

    Private Declare Function RegSetValue Lib "CoreDll.dll" ( _
        ByVal hKey As IntPtr, _
        ByVal lpSubKey As String, _
        ByVal dwType As Integer, _
        ByVal lpData As String, _
        ByVal cbData As Integer) As Integer
    Private Declare Function WinCe_RegSetValueEx Lib "CoreDll.dll" Alias "RegSetValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByVal dwType As REGTYPE, _
        ByVal lpData As IntPtr, _
        ByVal cbData As Integer) As Integer
    Private Declare Function Win32_RegSetValueEx Lib "Advapi32.DLL" Alias "RegSetValueEx" ( _
     ByVal hKey As IntPtr, _
     ByVal lpValueName As String, _
     ByVal Res1 As Integer, _
     ByVal dwType As REGTYPE, _
     ByVal lpData As IntPtr, _
     ByVal cbData As Integer) As Integer
    Private Declare Function WinCe_RegSetValueEx Lib "CoreDll.dll" Alias "RegSetValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByVal dwType As REGTYPE, _
        ByRef piData As Integer, _
        ByVal cbData As Integer) As Integer
    Private Declare Function Win32_RegSetValueEx Lib "Advapi32.DLL" Alias "RegSetValueEx" ( _
       ByVal hKey As IntPtr, _
       ByVal lpValueName As String, _
       ByVal Res1 As Integer, _
       ByVal dwType As REGTYPE, _
       ByRef piData As Integer, _
       ByVal cbData As Integer) As Integer
    Private Declare Function WinCe_RegSetValueEx Lib "CoreDll.dll" Alias "RegSetValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByVal dwType As REGTYPE, _
        ByVal strData As String, _
        ByVal cbData As Integer) As Integer
    Private Declare Function Win32_RegSetValueEx Lib "advapi32.DLL" Alias "RegSetValueEx" ( _
        ByVal hKey As IntPtr, _
        ByVal lpValueName As String, _
        ByVal Res1 As Integer, _
        ByVal dwType As REGTYPE, _
        ByVal strData As String, _
        ByVal cbData As Integer) As Integer
#End Region

    ''' <summary>
    ''' The platform is read from Environment.OSVersion on every call, so the same compiled code
    ''' runs on both systems.
    ''' </summary>
    Private Function RegCloseKey(ByVal hKey As IntPtr) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCe_RegCloseKey(hKey)
        Else
            Return Win32_RegCloseKey(hKey)
        End If
    End Function
    ''' <summary>
    ''' Opens lpSubKey below hKey, or creates it when it is absent, as RegCreateKeyEx does. The
    ''' handle comes back in phkResult, and whether the key is new comes back in lpdwDisposition.
    ''' </summary>
    Private Function RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            ' On CE the requested samDesired is replaced by 0, so KEY_READ and KEY_WRITE only
            ' reach the desktop call.
            Return WinCE_RegCreateKeyEx(hKey, lpSubKey, Reserved, lpClass, dwOptions, 0, lpSecurityAttributes, phkResult, lpdwDisposition)
        Else
            Return Win32_RegCreateKeyEx(hKey, lpSubKey, Reserved, lpClass, dwOptions, samDesired, lpSecurityAttributes, phkResult, lpdwDisposition)
        End If
    End Function

    Private Function RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCE_RegDeleteKey(hKey, lpSubKey)
        Else
            Return Win32_RegDeleteKey(hKey, lpSubKey)
        End If

    End Function
    ''' <summary>
    ''' These overloads mirror the three import shapes, and VB picks one from the type of the data
    ''' argument. For example, the string GetValue passes a StringBuilder, and the numeric GetValue
    ''' passes an Integer variable.
    ''' </summary>
    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCE_RegQueryValueEx(hKey, lpValueName, Res1, lpType, iptrData, lpcbData)
        Else
            Return Win32_RegQueryValueEx(hKey, lpValueName, Res1, lpType, iptrData, lpcbData)
        End If

    End Function
    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCE_RegQueryValueEx(hKey, lpValueName, Res1, lpType, strData, lpcbData)
        Else
            Return Win32_RegQueryValueEx(hKey, lpValueName, Res1, lpType, strData, lpcbData)
        End If

    End Function
    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCE_RegQueryValueEx(hKey, lpValueName, Res1, lpType, piData, lpcbData)
        Else
            Return Win32_RegQueryValueEx(hKey, lpValueName, Res1, lpType, piData, lpcbData)
        End If

    End Function


    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef lpData As IntPtr, ByVal cbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCe_RegSetValueEx(hKey, lpValueName, Res1, dwType, lpData, cbData)
        Else
            Return Win32_RegSetValueEx(hKey, lpValueName, Res1, dwType, lpData, cbData)
        End If
    End Function
    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCe_RegSetValueEx(hKey, lpValueName, Res1, dwType, piData, cbData)
        Else
            Return Win32_RegSetValueEx(hKey, lpValueName, Res1, dwType, piData, cbData)
        End If
    End Function

    ''' <summary>
    ''' This String overload is used by SetValue. The caller supplies cbData, which the native call
    ''' takes as the number of bytes to store.
    ''' </summary>
    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Return WinCe_RegSetValueEx(hKey, lpValueName, Res1, dwType, strData, cbData)
        Else
            Return Win32_RegSetValueEx(hKey, lpValueName, Res1, dwType, strData, cbData)
        End If
    End Function


    ''' <summary>
    ''' Deletes strKeyName below hkeyHive and returns True only when RegDeleteKey reports 0. The
    ''' status stays in intReturn either way.
    ''' </summary>
    Public Function DeleteKey(ByVal strKeyName As String) As Boolean

        intReturn = RegDeleteKey(hkeyHive, strKeyName)

        If intReturn <> 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads a string value by opening the subkey, querying into the buffer and closing the key.
    ''' Only after that does it copy the text to strValue, so strValue is untouched whenever False
    ''' is returned.
    ''' </summary>
    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef strValue As String) As Boolean

        ' The open uses RegCreateKeyEx, so reading from a missing subkey creates that subkey
        ' empty, and the value query that follows then fails.
        intReturn = RegCreateKeyEx(hkeyHive, _
                                   strKeyName, _
                                   0, _
                                   String.Empty, _
                                   0, _
                                   KEY_READ, _
                                   IntPtr.Zero, _
                                   hkeyCurrent, _
                                   regdispResult)

        If intReturn <> 0 Then
            Return False
        End If

        Dim cbValue As Integer
        Dim strb As New Text.StringBuilder(cbMAX)
        ' cbValue starts at cbMAX bytes and is updated by the call. Data that do not fit make the
        ' query return an error code, and the method then returns False.
        cbValue = cbMAX
        ' REG_NONE is a constant, so VB passes a temporary copy for the ByRef type argument; the
        ' type reported for the stored value is discarded and not checked.
        intReturn = RegQueryValueEx(hkeyCurrent, _
                strValueName, _
                0, _
                REGTYPE.REG_NONE, _
                strb, _
                cbValue)

        ' The key is still closed on a query failure, but the close status is not stored, so the
        ' query error stays in intReturn.
        If intReturn <> 0 Then
            RegCloseKey(hkeyCurrent)
            Return False
        End If

        ' Close the key and return	

        intReturn = RegCloseKey(hkeyCurrent)

        ' A failed close also gives False, even though the value was read, and strValue stays
        ' unchanged.
        If intReturn <> 0 Then
            Return False
        End If

        ' Convert the null-terminated value to String		
        strValue = strb.ToString()

        Return True
    End Function

    ''' <summary>
    ''' Reads a DWORD using the same open, query and close order as the string overload. intValue is
    ''' handed straight to the native call, so it may already hold the read value when a later close
    ''' fails and False is returned.
    ''' </summary>
    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef intValue As Integer) As Boolean

        intReturn = RegCreateKeyEx(hkeyHive, _
                                  strKeyName, _
                                  0, _
                                  String.Empty, _
                                  0, _
                                  KEY_READ, _
                                  IntPtr.Zero, _
                                  hkeyCurrent, _
                                  regdispResult)

        If intReturn <> 0 Then
            Return False
        End If

        ' Marshal.SizeOf of an Integer is 4, which matches the size of a REG_DWORD.
        Dim cbValue As Integer = Marshal.SizeOf(intValue)
        intReturn = RegQueryValueEx(hkeyCurrent, _
                strValueName, _
                0, _
                REGTYPE.REG_NONE, _
                intValue, _
                cbValue)

        If intReturn <> 0 Then
            RegCloseKey(hkeyCurrent)
            Return False
        End If

        intReturn = RegCloseKey(hkeyCurrent)

        If intReturn <> 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Boolean read built on the Integer overload; boolValue changes only when that read succeeds.
    ''' </summary>
    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef boolValue As Boolean) As Boolean

        Dim ret As Boolean
        Dim intValue As Integer
        ret = GetValue(strKeyName, strValueName, intValue)

        If ret = True Then
            ' Convert.ToBoolean maps 0 to False and any other value, such as 1 or -1, to True.
            boolValue = Convert.ToBoolean(intValue)
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Writes strValue as a REG_SZ under strValueName. The subkey is first opened or created with
    ''' write access and is closed afterwards.
    ''' </summary>
    Public Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal strValue As String) As Boolean

        intReturn = RegCreateKeyEx(hkeyHive, _
                                   strKeyName, _
                                   0, _
                                   String.Empty, _
                                   0, _
                                   KEY_WRITE, _
                                   IntPtr.Zero, _
                                   hkeyCurrent, _
                                   regdispResult)

        If intReturn <> 0 Then
            Return False
        End If

        ' The byte count assumes two bytes per character plus a two-byte terminator: "abc" gives 3
        ' * 2 + 2 = 8.
        intReturn = RegSetValueEx(hkeyCurrent, _
                strValueName, _
                0, _
                REGTYPE.REG_SZ, _
                strValue, _
                (strValue.Length * 2) + 2)

        ' If the write fails, the key is closed before False is returned, and the write error is
        ' kept in intReturn.
        If intReturn <> 0 Then
            RegCloseKey(hkeyCurrent)
            Return False
        End If

        intReturn = RegCloseKey(hkeyCurrent)

        If intReturn <> 0 Then
            Return False
        End If

        Return True

    End Function

    Public Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal intValue As Integer) As Boolean

        intReturn = RegCreateKeyEx(hkeyHive, _
                                   strKeyName, _
                                   0, _
                                   String.Empty, _
                                   0, _
                                   KEY_WRITE, _
                                   IntPtr.Zero, _
                                   hkeyCurrent, _
                                   regdispResult)

        If intReturn <> 0 Then
            Return False
        End If
        ' The value is stored as a 4-byte REG_DWORD. The Integer is passed by reference so the
        ' native side reads it from the variable.
        intReturn = RegSetValueEx(hkeyCurrent, _
                strValueName, 0, REGTYPE.REG_DWORD, intValue, _
                Marshal.SizeOf(intValue))

        If intReturn <> 0 Then
            RegCloseKey(hkeyCurrent)
            Return False
        End If

        intReturn = RegCloseKey(hkeyCurrent)

        If intReturn <> 0 Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Stores a Boolean as a DWORD through the Integer overload, so the Boolean GetValue reads it
    ''' back.
    ''' </summary>
    Public Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal boolValue As Boolean) As Boolean

        Dim intValue As Integer
        ' Convert.ToInt16 turns True into 1 and False into 0, unlike CInt(True), which gives -1.
        ' The Short is widened to Integer on assignment.
        intValue = Convert.ToInt16(boolValue)
        Return SetValue(strKeyName, strValueName, intValue)

    End Function

End Module
