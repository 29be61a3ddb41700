' Declares registry enums and, for each registry call, two P/Invoke entries with identical
' signatures, one bound to coredll.dll and one to Advapi32.DLL, plus a private routine of the same
' name taking the same arguments. Query and set calls are overloaded by data shape: an IntPtr
' buffer, text, or a ByRef Integer for a DWORD. The public DeleteKey, GetValue and SetValue sit on
' top. Every private routine returns 0 and every public one returns True without calling any
' import or assigning its ByRef argument.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module ModRegistry
    ''' <summary>
    ''' Values reported through lpdwDisposition of RegCreateKeyEx: 1 when the key was created, 2
    ''' when it already existed.
    ''' </summary>
    Public Enum REGDISP
        REG_CREATED_NEW_KEY = 1
        REG_OPENED_EXISTING_KEY = 2
    End Enum

    ''' <summary>
    ''' REG_DWORD and REG_DWORD_LITTLE_ENDIAN share the value 4, so converting 4 back to a name may
    ''' give either.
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
    ''' These hex literals are Integer in VB, so they are negative; HKEY_LOCAL_MACHINE is
    ''' -2147483646. They stay sign-extended when converted to a 64-bit IntPtr, which matches how
    ''' Windows defines the predefined key handles.
    ''' </summary>
    Public Enum HKEY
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
    ''' Module-level fields exist as one shared copy for every caller, so use from several threads
    ''' would share them.
    ''' </summary>
    Private hkeyHive As IntPtr
    Private iType As REGTYPE
    Private hkeyCurrent As IntPtr
    Private intReturn As Integer
    Private cbData As Integer
    Private regdispResult As REGDISP

    ''' <summary>
    ''' Each call has a coredll.dll import for Windows CE and an Advapi32.DLL import for desktop
    ''' Windows. Under DllImport's default ANSI character set, the runtime resolves the Advapi32
    ''' names to their A-suffixed exports.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegCloseKey")> Private Function WinCe_RegCloseKey(ByVal hKey As IntPtr) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegCloseKey")> Private Function Win32_RegCloseKey(ByVal hKey As IntPtr) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegCreateKeyEx")> Private Function WinCE_RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegCreateKeyEx")> Private Function Win32_RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegDeleteKey")> Private Function WinCE_RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegDeleteKey")> Private Function Win32_RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
    End Function

    ''' <summary>
    ''' Raw-buffer form: lpcbData goes in as the buffer size in bytes and comes back as the count
    ''' written, and lpType reports the stored REGTYPE.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")> Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")> Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Integer) As Integer
    End Function
    ''' <summary>
    ''' Text form: the StringBuilder's capacity must cover lpcbData bytes, including the terminating
    ''' null.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")> Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")> Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Integer) As Integer
    End Function
    ''' <summary>
    ''' DWORD form: the value lands directly in piData, so lpcbData should be 4.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")> Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")> Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegReplaceKey")> Private Function RegReplaceKey(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal lpNewFile As String, ByVal lpOldFile As String) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="RegRestoreKey")> Private Function RegRestoreKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal dwFlags As Integer) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="RegSaveKey")> Private Function RegSaveKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal lpSecurityAttributes As IntPtr) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValue")> Private Function RegSetValue(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")> Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")> Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")> Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")> Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' String form: strData is sent as ANSI text and cbData counts bytes including the terminator,
    ''' so "abc" needs 4.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")> Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
    End Function
    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")> Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
    End Function

    Private Function RegCloseKey(ByVal hKey As IntPtr) As Integer
        Return 0
    End Function

    Private Function RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Integer
        Return 0
    End Function

    Private Function RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' The three RegQueryValueEx overloads are told apart by the fifth argument's type: IntPtr,
    ''' StringBuilder or Integer.
    ''' </summary>
    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef lpData As IntPtr, ByVal cbData As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' DWORD form: cbData should be 4, the size of an Integer in bytes.
    ''' </summary>
    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' strKeyName has no As clause, which Option Strict Off allows, so the parameter is typed
    ''' Object.
    ''' </summary>
    Public Function DeleteKey(ByVal strKeyName) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Each overload is chosen by the type of the ByRef variable (String, Integer or Boolean). The
    ''' value travels back through that variable, and the Boolean return signals success.
    ''' </summary>
    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef strValue As String) As Boolean
        Return True
    End Function

    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef intValue As Integer) As Boolean
        Return True
    End Function

    Public Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef boolValue As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' With untyped parameters this is the Object overload. A call with (String, String, 5) binds
    ''' to the Integer overload below as more specific. A call with (String, String, "x") lands
    ''' here, because only Object takes a String by widening.
    ''' </summary>
    Public Function SetValue(ByVal strKeyName, ByVal strValueName, ByVal strValue) As Boolean
        Return True
    End Function

    Public Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal intValue As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A Boolean third argument binds here rather than to the Object overload.
    ''' </summary>
    Public Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal boolValue As Boolean) As Boolean
        Return True
    End Function

End Module
