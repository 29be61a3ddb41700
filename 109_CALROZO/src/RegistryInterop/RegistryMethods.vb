' Declares Win32 registry entry points in pairs: one bound to coredll.dll for Windows CE and one
' to Advapi32.DLL for desktop Windows. RegQueryValueEx and RegSetValueEx each have overloads that
' differ only in how the data buffer is marshaled. RegReplaceKey, RegRestoreKey, RegSaveKey and
' RegSetValue are declared for coredll.dll only. The private wrapper methods mirror the native
' signatures, but each returns 0 without calling either library. Every public query returns True
' whatever its key path or value name. Because this is a Module, its fields exist once and are
' shared by every caller.
Imports CALROZO
#Region "Imports"

Imports System
Imports System.Security
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

#End Region 'Imports

Namespace Global.RegistryInterop
Partial Module RegistryMethods

#Region "Deklarationen"

    ''' <summary>
    ''' Module fields have one copy per process, so a handle stored here can be seen and overwritten
    ''' by any other registry call running at the same time.
    ''' </summary>
    Private m_KeyHandle As IntPtr
    Private m_ValueKind As RegistryValueKind2
    Private m_SubKeyHandle As IntPtr
    Private m_Result As Integer
    Private m_DataSize As Integer
    ''' <summary>
    ''' Has the type of RegCreateKeyEx's lpdwDisposition output, which reports whether the key was
    ''' newly created or an existing key was opened.
    ''' </summary>
    Private m_Disposition As RegistryKeyDisposition

    ''' <summary>
    ''' RegCloseKey releases a handle from RegCreateKeyEx, and it returns 0 on success like every
    ''' registry function declared here.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegCloseKey")>
    Private Function CeRegCloseKey(ByVal hKey As IntPtr) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegCloseKey")>
    Private Function NtRegCloseKey(ByVal hKey As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Reserved must be 0, samDesired is the requested access mask, and phkResult receives a key
    ''' handle that must later go to RegCloseKey from the same library.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegCreateKeyEx")>
    Private Function CeRegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As RegistryKeyDisposition) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegCreateKeyEx")>
    Private Function NtRegCreateKeyEx(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByRef lpdwDisposition As RegistryKeyDisposition) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegDeleteKey")>
    Private Function CeRegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
    End Function

    ''' <summary>
    ''' On desktop Windows, RegDeleteKey fails for a key that still has subkeys, so a tree has to be
    ''' deleted from its leaves upward.
    ''' </summary>
    <DllImport("Advapi32.DLL", EntryPoint:="RegDeleteKey")>
    Private Function NtRegDeleteKey(ByVal hKey As IntPtr, ByVal lpSubKey As String) As Integer
    End Function

    ''' <summary>
    ''' Passing IntPtr.Zero as lpData makes the call report only the type and the needed byte count
    ''' in lpcbData. A second call can then pass a buffer of that size.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function CeRegQueryValueExPtr(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByVal lpData As IntPtr, ByRef lpcbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function NtRegQueryValueExPtr(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByVal lpData As IntPtr, ByRef lpcbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' lpcbData is a byte count in both directions: it holds the buffer size on input and the bytes
    ''' written, including the terminator, on output. The builder's capacity must cover the size
    ''' passed in.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function CeRegQueryValueExString(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByVal lpData As StringBuilder, ByRef lpcbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function NtRegQueryValueExString(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByVal lpData As StringBuilder, ByRef lpcbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' A ByRef Integer gives the call a 4-byte buffer, which suits DWORD values; lpcbData must be 4
    ''' on input.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")>
    Private Function CeRegQueryValueExInt(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegQueryValueEx")>
    Private Function NtRegQueryValueExInt(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As RegistryValueKind2, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' Like RegRestoreKey and RegSaveKey below, this entry point has no Advapi32.DLL counterpart
    ''' here, so these calls exist only for coredll.dll.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegReplaceKey")>
    Private Function CeRegReplaceKey(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal lpNewFile As String, ByVal lpOldFile As String) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegRestoreKey")>
    Private Function CeRegRestoreKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal dwFlags As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSaveKey")>
    Private Function CeRegSaveKey(ByVal hKey As IntPtr, ByVal lpFile As String, ByVal lpSecurityAttributes As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' RegSetValue writes the unnamed default value of lpSubKey, taking the data as a string with
    ''' its size in cbData.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValue")>
    Private Function CeRegSetValue(ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' cbData is the byte length of the data at lpData; for string kinds it includes the
    ''' terminating null.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function CeRegSetValueExPtr(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByVal lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function NtRegSetValueExPtr(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByVal lpData As IntPtr, ByVal cbData As Integer) As Integer
    End Function

    ''' <summary>
    ''' The Integer is passed by reference, so the native side reads its 4 bytes; cbData should
    ''' therefore be 4.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function CeRegSetValueExInt(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByRef lpData As Integer, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function NtRegSetValueExInt(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByRef lpData As Integer, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("coredll.dll", EntryPoint:="RegSetValueEx")>
    Private Function CeRegSetValueExString(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByVal lpData As String, ByVal cbData As Integer) As Integer
    End Function

    <DllImport("Advapi32.DLL", EntryPoint:="RegSetValueEx")>
    Private Function NtRegSetValueExString(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As RegistryValueKind2, ByVal lpData As String, ByVal cbData As Integer) As Integer
    End Function

#End Region 'Deklarationen

#Region "Methoden"

    ''' <summary>
    ''' Returns 0 without calling CeRegCloseKey or NtRegCloseKey. 0 is the code the native functions
    ''' use for success, ERROR_SUCCESS.
    ''' </summary>
    Private Function CloseKey(ByVal hKey As IntPtr) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 and assigns neither result nor disposition, so the caller's variables keep
    ''' whatever they held before the call, for example IntPtr.Zero.
    ''' </summary>
    Private Function CreateKey(ByVal hKey As IntPtr, ByVal subKey As Object, ByVal reserved As Integer, ByVal keyClass As Object, ByVal options As Integer, ByVal desiredAccess As Integer, ByVal securityAttributes As IntPtr, ByRef result As IntPtr, ByRef disposition As RegistryKeyDisposition) As Integer
        Return 0
    End Function

    Private Function DeleteKey(ByVal hKey As IntPtr, ByVal subKey As Object) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 without writing kind or dataSize. A caller that passed dataSize = 64 still reads
    ''' 64 afterwards, even though nothing was copied to data.
    ''' </summary>
    Private Function QueryValuePtr(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByRef kind As RegistryValueKind2, ByVal data As IntPtr, ByRef dataSize As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Reports success and leaves kind and dataSize as the caller passed them; the data object is
    ''' not written.
    ''' </summary>
    Private Function QueryValueString(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByRef kind As RegistryValueKind2, ByVal data As Object, ByRef dataSize As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 and leaves data unchanged, so an Integer that held 7 before the call still holds
    ''' 7.
    ''' </summary>
    Private Function QueryValueInt(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByRef kind As RegistryValueKind2, ByRef data As Integer, ByRef dataSize As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 whatever the kind, data or size, so no registry value is written.
    ''' </summary>
    Private Function SetValuePtr(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByVal kind As RegistryValueKind2, ByRef data As IntPtr, ByVal dataSize As Integer) As Integer
        Return 0
    End Function

    Private Function SetValueInt(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByVal kind As RegistryValueKind2, ByRef data As Integer, ByVal dataSize As Integer) As Integer
        Return 0
    End Function

    Private Function SetValueString(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByVal kind As RegistryValueKind2, ByVal data As Object, ByVal dataSize As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns True for any keyPath, including Nothing.
    ''' </summary>
    Public Function IsRegistryAvailable(ByVal keyPath As Object) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True without assigning value, so a caller whose variable held "x" still sees "x".
    ''' True therefore does not show that anything was read.
    ''' </summary>
    Public Function TryGetRegistryString(ByVal keyPath As Object, ByVal valueName As Object, ByRef value As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves value as it was; an Integer preset to 0 stays 0.
    ''' </summary>
    Public Function TryGetRegistryInt(ByVal keyPath As Object, ByVal valueName As Object, ByRef value As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves value unchanged, so a Boolean preset to False stays False.
    ''' </summary>
    Public Function TryGetRegistryBool(ByVal keyPath As Object, ByVal valueName As Object, ByRef value As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' value is passed ByVal, so only members of the passed object could change here, never the
    ''' caller's variable. The method returns True either way.
    ''' </summary>
    Public Function TryGetRegistryValue(ByVal keyPath As Object, ByVal valueName As Object, ByVal value As Object) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True for any expected value; for example, both 5 and -1 count as matching.
    ''' </summary>
    Public Function CheckRegistryInt(ByVal keyPath As Object, ByVal valueName As Object, ByVal value As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True whether the expected value is True or False.
    ''' </summary>
    Public Function CheckRegistryBool(ByVal keyPath As Object, ByVal valueName As Object, ByVal value As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Does nothing, so the module fields keep their current values.
    ''' </summary>
    Friend Sub ResetState()
    End Sub

    Friend Function IsSupported() As Boolean
        Return True
    End Function

    Friend Function IsEnabled() As Boolean
        Return True
    End Function

    Friend Function GetCurrentContext() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing converts to PlatformID value 0, which is Win32S. Comparing the result with
    ''' PlatformID.WinCE or PlatformID.Win32NT is therefore False for every source.
    ''' </summary>
    Friend Function GetPlatform(ByVal source As Object) As PlatformID
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 for any handle, including IntPtr.Zero, and ignores state.
    ''' </summary>
    Friend Function GetHandleState(ByVal handle As IntPtr, ByVal state As Object) As Integer
        Return 0
    End Function

    Friend Function GetHandleStatus(ByVal handle As IntPtr) As Integer
        Return 0
    End Function

    Friend Function WrapValue(ByVal value As Object) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 for every value, and IsValidCode below accepts that 0 like any other code.
    ''' </summary>
    Friend Function GetValueCode(ByVal value As Object) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns True for every code, including 0 and negative numbers.
    ''' </summary>
    Friend Function IsValidCode(ByVal code As Integer) As Boolean
        Return True
    End Function

    Friend Function GetObjectCode(ByVal value As Object) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns the success code 0 for any kind and size, without calling a native RegSetValueEx
    ''' overload.
    ''' </summary>
    Friend Function WriteRegistryValue(ByVal hKey As IntPtr, ByVal valueName As Object, ByVal reserved As Integer, ByVal kind As RegistryValueKind2, ByVal data As Object, ByVal dataSize As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 for both True and False, so the two flags cannot be told apart in the result.
    ''' </summary>
    Friend Function ToShortFlag(ByVal value As Boolean) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Returns True for any pair of objects and any code.
    ''' </summary>
    Friend Function ValidateRegistryCode(ByVal first As Object, ByVal second As Object, ByVal code As Integer) As Boolean
        Return True
    End Function

#End Region 'Methoden

End Module
End Namespace
