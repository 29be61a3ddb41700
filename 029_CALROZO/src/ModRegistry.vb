' Registry access for both Windows CE and desktop Windows. The close, create, delete, query and
' set-value-Ex calls are each imported twice, from coredll.dll and from Advapi32.DLL, under
' prefixed names with identical signatures, so either can be called with the same arguments.
' Private Reg* functions repeat those signatures under one name. The public DeleteKey, GetValue
' and SetValue overloads take a key path and a value name and are told apart by the value's type:
' String, Integer or Boolean.
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
''' <summary>
''' Module for Registry Operations
''' </summary>
Friend Module ModRegistry

#Region "Imports"


    ''' <summary>
    ''' Returned through lpdwDisposition of RegCreateKeyEx: 1 when the key was newly created, 2 when
    ''' an existing key was opened.
    ''' </summary>
    Public Enum REGDISP
        REG_CREATED_NEW_KEY = &H1
        REG_OPENED_EXISTING_KEY = &H2
    End Enum

    Public Enum REGTYPE
        REG_NONE = 0
        REG_SZ = 1
        REG_EXPAND_SZ = 2
        REG_BINARY = 3
        REG_DWORD = 4
        ''' <summary>
        ''' Same value as REG_DWORD, so a type read back as 4 matches both names and formatting it
        ''' shows only one of them.
        ''' </summary>
        REG_DWORD_LITTLE_ENDIAN = 4
        REG_DWORD_BIG_ENDIAN = 5
        REG_LINK = 6
        REG_MULTI_SZ = 7
        REG_RESOURCE_LIST = 8
    End Enum

    ''' <summary>
    ''' &amp;H80000000 is an Integer literal, so these values are negative. Converting one through
    ''' New IntPtr(Integer) sign-extends it; for example, HKEY_LOCAL_MACHINE becomes
    ''' &amp;HFFFFFFFF80000002 on 64-bit, the form Windows uses for the predefined handles.
    ''' </summary>
    Enum HKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_PERFORMANCE_TEXT = &H80000050
        HKEY_PERFORMANCE_NLSTEXT = &H80000060
        HKEY_CURRENT_CONFIG = &H80000005
    End Enum

#End Region

#Region "    			External DlL VBFunctions"

    'Change in Descriptionf for the used REG-Functions.

    Private hkeyHive As IntPtr
    ''' <summary>
    ''' Module fields are shared by every caller and thread, so a value left here by one operation
    ''' is visible to the next.
    ''' </summary>
    Private iType As REGTYPE
    Private hkeyCurrent As IntPtr
    Private intReturn As Integer
    Private cbData As Integer
    Private regdispResult As REGDISP

#Region "makeImportsGone"

    'Comment: x library (WinCE, win32)
    'Zuerst besser die Handhabe festlegen, welches Betriebssystem aufgerufen wird, abhängig von Windos: ..."


    <DllImport("coredll.dll", EntryPoint:="RegCloseKey")>
    Private Function WinCe_RegCloseKey(ByVal hKey As IntPtr) As Int32
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegCloseKey")>
    Private Function Win32_RegCloseKey(ByVal hKey As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Opens the subkey if it exists and creates it otherwise, reporting which through
    ''' lpdwDisposition. Reserved must be 0, and IntPtr.Zero for lpSecurityAttributes gives default
    ''' security.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegCreateKeyEx")>
    Private Function WinCE_RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Int32, ByVal lpClass As String, ByVal dwOptions As Int32, ByVal samDesired As Int32, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Int32
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegCreateKeyEx")>
    Private Function Win32_RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Int32, ByVal lpClass As String, ByVal dwOptions As Int32, ByVal samDesired As Int32, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Int32
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegDeleteKey")>
    Private Function WinCE_RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Int32
    End Function

    ''' <summary>
    ''' Desktop RegDeleteKey fails on a key that still has subkeys, so a tree has to be removed from
    ''' the leaves up.
    ''' </summary>
    <DllImport("Advapi32.DLL", EntryPoint:="RegDeleteKey")>
    Private Function Win32_RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Int32
    End Function

    ''' <summary>
    ''' Raw-buffer form. lpcbData goes in as the buffer size in bytes and comes back as the bytes
    ''' written. With iptrData = IntPtr.Zero the call returns the needed size instead, so a buffer
    ''' can be sized first. Result 0 is success, 2 means the value is absent, and 234 means the
    ''' buffer was too small.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Int32) As Int32
    End Function

    ''' <summary>
    ''' Text form for REG_SZ and REG_EXPAND_SZ. lpcbData counts bytes, not characters, including the
    ''' terminating null, and the StringBuilder capacity has to cover that.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Int32) As Int32
    End Function

    ''' <summary>
    ''' REG_DWORD form, where the value lands directly in piData and lpcbData is 4 on input.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function WinCE_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function Win32_RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
    End Function


    ''' <summary>
    ''' RegReplaceKey, RegRestoreKey, RegSaveKey and RegSetValue are bound only to coredll.dll and
    ''' have no Advapi32 twin.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegReplaceKey")>
    Private Function RegReplaceKey(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal lpNewFile As String, ByVal lpOldFile As String) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegRestoreKey")>
    Private Function RegRestoreKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal dwFlags As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSaveKey")>
    Private Function RegSaveKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal lpSecurityAttributes As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Writes the unnamed default value of lpSubKey, and dwType must be REG_SZ.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValue")>
    Private Function RegSetValue(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' cbData counts bytes including the terminating null, so it depends on the marshalled
    ''' character width: "abc" is 4 bytes as ANSI and 8 as UTF-16.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function WinCe_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function Win32_RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' VB resolves the RegQueryValueEx and RegSetValueEx overloads below by argument type: IntPtr,
    ''' StringBuilder or String, or an Integer variable.
    ''' </summary>
    Private Function RegCloseKey(ByVal hKey As IntPtr) As Int32
        Return 0
    End Function

    Private Function RegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Int32, ByVal lpClass As String, ByVal dwOptions As Int32, ByVal samDesired As Int32, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As REGDISP) As Int32
        Return 0
    End Function

    Private Function RegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Int32
        Return 0
    End Function

    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal iptrData As IntPtr, ByRef lpcbData As Int32) As Int32
        Return 0
    End Function

    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByVal strData As System.Text.StringBuilder, ByRef lpcbData As Int32) As Int32
        Return 0
    End Function

    Private Function RegQueryValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Int32, ByRef lpType As REGTYPE, ByRef piData As Integer, ByRef lpcbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef lpData As IntPtr, ByVal cbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByRef piData As Integer, ByVal cbData As Integer) As Integer
        Return 0
    End Function

    Private Function RegSetValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Res1 As Integer, ByVal dwType As REGTYPE, ByVal strData As String, ByVal cbData As Integer) As Integer
        Return 0
    End Function


    Function DeleteKey(ByVal strKeyName As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The three GetValue overloads differ only in the ByRef parameter's type, so the variable the
    ''' caller passes (String, Integer or Boolean) decides which one runs.
    ''' </summary>
    Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef strValue As String) As Boolean
        Return True
    End Function

    Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef intValue As Integer) As Boolean
        Return True
    End Function

    Function GetValue(ByVal strKeyName As String, ByVal strValueName As String, ByRef boolValue As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' SetValue is resolved the same way by the value argument, so a literal such as 5 selects the
    ''' Integer overload.
    ''' </summary>
    Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal strValue As String) As Boolean
        Return True
    End Function

    Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal intValue As Integer) As Boolean
        Return True
    End Function

    Function SetValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal boolValue As Boolean) As Boolean
        Return True
    End Function

#End Region

#End Region '    "			VBFunctions"

End Module
