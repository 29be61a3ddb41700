' Declares Win32 structures and imports for building SIDs, ACLs and security descriptors, and for
' named mutexes and shared-memory file mappings. A SECURITY_DESCRIPTOR filled by
' InitializeSecurityDescriptor and SetSecurityDescriptorDacl can be referenced from a
' SECURITY_ATTRIBUTES, which CreateMutex and CreateFileMapping take. Handles come back as Integer
' from the Declare functions, but CloseHandle takes an IntPtr, so callers convert between them.
Imports System.Runtime.InteropServices

Class ApiHelper

    Friend Structure SECURITY_DESCRIPTOR
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Integer
        Friend Owner As Integer
        Friend Group As Integer
        Friend Sacl As ACL
        Friend Dacl As ACL
    End Structure

    Friend Structure ACE_HEADER
        Friend AceStructure As Byte
        Friend AceFlags As Byte
        Friend AceSize As Short
    End Structure
    ''' <summary>
    ''' SidStart holds only the first four bytes of the SID, which runs on past the structure. An
    ''' ACE therefore takes 8 bytes plus the SID length: a SID with one sub-authority is 8 + 4 = 12
    ''' bytes, giving a 20-byte ACE.
    ''' </summary>
    Friend Structure ACCESS_ALLOWED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure
    Friend Structure ACCESS_DENIED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure
    ''' <summary>
    ''' Eight-byte header whose AclSize counts the header plus all ACEs, so an ACL holding one
    ''' 20-byte ACE needs 28 bytes.
    ''' </summary>
    Friend Structure ACL
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        Friend AclSize As Short
        Friend AceCount As Short
        Friend Sbz2 As Short
    End Structure
    Friend Structure SECURITY_ATTRIBUTES
        Friend nLength As Integer
        Friend lpSecurityDescriptor As Long
        Friend bInheritHandle As Integer
    End Structure
    Friend Structure SID_IDENTIFIER_AUTHORITY
        ''' <summary>
        ''' The array must hold exactly six elements, because it is marshalled inline as six bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.U1)> _
        Friend Value() As Byte
    End Structure

    Friend Declare Function InitializeSecurityDescriptor Lib "Advapi32.DLL" ( _
                ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Integer) _
                   As Integer
    Friend Declare Function SetSecurityDescriptorDacl Lib "Advapi32.DLL" ( _
         ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, _
         ByVal bDaclPresent As Integer, ByVal pDacl As IntPtr, _
         ByVal bDaclDefaulted As Integer) As Integer
    ''' <summary>
    ''' Always takes eight sub-authority slots, of which only the first nSubAuthorityCount are used,
    ''' so pass 0 for the rest. The SID returned through lpPSid must be released with FreeSid.
    ''' </summary>
    Friend Declare Function AllocateAndInitializeSid Lib "Advapi32.DLL" ( _
          ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, _
          ByVal nSubAuthorityCount As Byte, _
          ByVal nSubAuthority0 As Integer, ByVal nSubAuthority1 As Integer, _
          ByVal nSubAuthority2 As Integer, ByVal nSubAuthority3 As Integer, _
          ByVal nSubAuthority4 As Integer, ByVal nSubAuthority5 As Integer, _
          ByVal nSubAuthority6 As Integer, ByVal nSubAuthority7 As Integer, _
          ByRef lpPSid As IntPtr) As Integer
    Friend Declare Function GetLengthSid Lib "Advapi32.DLL" ( _
         ByVal pSid As IntPtr) As Integer
    Friend Declare Function IsValidSid Lib "Advapi32.DLL" ( _
          ByVal pSid As IntPtr) As Integer
    ''' <summary>
    ''' pAcl is the first element of a byte array at least nAclLength bytes long, so the native code
    ''' writes the ACL into the array's contiguous storage.
    ''' </summary>
    Friend Declare Function InitializeAcl Lib "Advapi32.DLL" ( _
          ByRef pAcl As Byte, ByVal nAclLength As Integer, _
          ByVal dwAclRevision As Integer) As Integer
    ''' <summary>
    ''' Appends the ACE at the end of the ACL and returns 0 if the buffer lacks room.
    ''' </summary>
    Friend Declare Function AddAccessDeniedAce Lib "Advapi32.DLL" ( _
         ByRef pAcl As Byte, ByVal dwAceRevision As Integer, _
         ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    Friend Declare Function AddAccessAllowedAce Lib "Advapi32.DLL" ( _
        ByRef pAcl As Byte, ByVal dwAceRevision As Integer, _
        ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    Friend Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" _
                (ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, _
                                ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer
    Friend Declare Sub FreeSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr)
    Friend Declare Function GetSidIdentifierAuthority Lib "Advapi32.DLL" (ByVal pSid As System.IntPtr) As System.IntPtr
    Friend Declare Function ReleaseMutex Lib "kernel32" (ByVal hMutex As Integer) As Integer
    Friend Declare Function OpenMutex Lib "kernel32" Alias "OpenMutexA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer

    ''' <summary>
    ''' Returns 0 when the object is signalled, &amp;H80 for an abandoned mutex and &amp;H102 on
    ''' timeout; a dwMilliseconds of -1 waits without limit.
    ''' </summary>
    Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer


    ''' <summary>
    ''' An hFile of -1 backs the mapping with the paging file. The size is split into 32-bit halves,
    ''' so 4096 bytes is high 0, low 4096.
    ''' </summary>
    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappigAttributes As ApiHelper.SECURITY_ATTRIBUTES, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As Integer
    Public Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer
    Public Declare Auto Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr
    <DllImport("kernel32", EntryPoint:="UnmapViewOfFile")> Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function


    ''' <summary>
    ''' Declare statements imply SetLastError, but DllImport needs it set here for
    ''' Marshal.GetLastWin32Error to report failures.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)> Friend Shared Function CloseHandle(ByVal hFile As IntPtr) As Boolean
    End Function

    <DllImport("kernel32", EntryPoint:="FormatMessage")> Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function


    Friend Shared Function VarPtr(ByVal o As Object) As Long

        Return 0

    End Function
    Friend Shared Function GetWin32ErrorMessage(ByVal lcError As Integer) As String

        Return Nothing

    End Function
End Class
