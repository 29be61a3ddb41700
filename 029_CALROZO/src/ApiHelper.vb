' Declares the Win32 structures and entry points used to build a security descriptor whose
' discretionary ACL is assembled from SIDs. That descriptor is handed through SECURITY_ATTRIBUTES
' when named mutexes and file mappings are created. The API imposes an order.
' InitializeSecurityDescriptor comes before SetSecurityDescriptorDacl, and InitializeAcl runs on a
' sized byte buffer before any Add*Ace call. Every SID from AllocateAndInitializeSid is released
' with FreeSid. Mapped views are released with UnmapViewOfFile and handles with CloseHandle.
Imports System.Runtime.InteropServices

Friend Class ApiHelper
    ''' <summary>
    ''' Passed ByRef to CreateMutex and CreateFileMapping. Sequential layout keeps the fields in
    ''' declared order. nLength is expected to hold the structure's byte size, and a nonzero
    ''' bInheritHandle lets child processes inherit the handle.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure SECURITY_ATTRIBUTES
        Friend nLength As Integer
        Friend lpSecurityDescriptor As Long
        Friend bInheritHandle As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure ACL
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        Friend AclSize As Short
        Friend AceCount As Short
        Friend Sbz2 As Short
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
     Friend Structure SECURITY_DESCRIPTOR
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Integer 'in Win32 SECURITY_DESCRIPTOR_CONTROL would be Short but Short can cause alignment problems
        Friend Owner As Integer
        Friend Group As Integer
        Friend Sacl As ACL
        Friend Dacl As ACL
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure ACE_HEADER
        Friend AceStructure As Byte
        Friend AceFlags As Byte
        Friend AceSize As Short
    End Structure

    ''' <summary>
    ''' SidStart stands for the first four bytes of a SID that continues past the structure, so the
    ''' real ACE size is the structure size minus 4 plus GetLengthSid. For example, header 4 + Mask
    ''' 4 + SidStart 4 = 12, and a 12-byte SID gives 12 - 4 + 12 = 20 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
     Friend Structure ACCESS_ALLOWED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
     Friend Structure ACCESS_DENIED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure


    ''' <summary>
    ''' Six bytes marshalled inline that hold the 48-bit authority value, most significant byte
    ''' first. Value must be created with six elements before the structure is passed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
     Friend Structure SID_IDENTIFIER_AUTHORITY
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, arraysubtype:=UnmanagedType.U1)> Friend Value() As Byte
    End Structure

    Friend Declare Function InitializeSecurityDescriptor Lib "Advapi32.DLL" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Integer) As Integer

    ''' <summary>
    ''' A nonzero bDaclPresent with pDacl = IntPtr.Zero installs a null DACL, which grants all
    ''' access to everyone, whereas an empty ACL denies all access.
    ''' </summary>
    Friend Declare Function SetSecurityDescriptorDacl Lib "Advapi32.DLL" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Integer, ByVal pDacl As IntPtr, ByVal bDaclDefaulted As Integer) As Integer

    Friend Declare Function AllocateAndInitializeSid Lib "Advapi32.DLL" (ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, ByVal nSubAuthorityCount As Byte, ByVal nSubAuthority0 As Integer, ByVal nSubAuthority1 As Integer, ByVal nSubAuthority2 As Integer, _
ByVal nSubAuthority3 As Integer, ByVal nSubAuthority4 As Integer, ByVal nSubAuthority5 As Integer, ByVal nSubAuthority6 As Integer, ByVal nSubAuthority7 As Integer, ByRef lpPSid As IntPtr) As Integer

    ''' <summary>
    ''' A SID takes 8 bytes plus 4 per subauthority, so two subauthorities give 16 bytes. This
    ''' length sizes both each ACE and the ACL buffer.
    ''' </summary>
    Friend Declare Function GetLengthSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As Integer

    Friend Declare Function IsValidSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As Integer

    ''' <summary>
    ''' ByRef Byte passes the address of a byte array's first element, so the ACL is built inside a
    ''' managed byte buffer. nAclLength must cover the 8-byte ACL header plus every ACE added later,
    ''' for example 8 + 20 = 28 for one ACE with a 12-byte SID.
    ''' </summary>
    Friend Declare Function InitializeAcl Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal nAclLength As Integer, ByVal dwAclRevision As Integer) As Integer

    ''' <summary>
    ''' Each call appends an ACE at the end. Windows checks ACEs in order, so deny entries must come
    ''' before allowed ones to take effect.
    ''' </summary>
    Friend Declare Function AddAccessDeniedAce Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, _
ByVal pSid As IntPtr) As Integer

    Friend Declare Function AddAccessAllowedAce Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer

    Friend Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" (ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer

    Friend Declare Sub FreeSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr)

    Friend Declare Function GetSidIdentifierAuthority Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As IntPtr

    Friend Declare Function ReleaseMutex Lib "kernel32" (ByVal hMutex As Integer) As Integer

    Friend Declare Function OpenMutex Lib "kernel32" Alias "OpenMutexA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer

    Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer

    ''' <summary>
    ''' The 64-bit maximum size is split into high and low halves, so 4096 bytes is passed as 0 and
    ''' 4096. An hFile of -1 backs the mapping with the paging file.
    ''' </summary>
    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappigAttributes As SECURITY_ATTRIBUTES, ByVal flProtect As Integer, _
      ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As Integer

    Public Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer

    Public Declare Auto Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, _
       ByVal dwNumberOfBytesToMap As Integer) As IntPtr

    <DllImport("kernel32", EntryPoint:="UnmapViewOfFile")>
    Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report the reason when this returns False.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)>
    Friend Shared Function CloseHandle(ByVal hFile As IntPtr) As Boolean
    End Function

    <DllImport("kernel32", EntryPoint:="FormatMessage")>
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function

    Public Sub New()
    End Sub

    Friend Shared Function VarPtr(ByVal o As Object) As Long
        Return 0
    End Function

    Friend Shared Function GetWin32ErrorMessage(ByVal lcError As Integer) As String
        Return Nothing
    End Function

End Class
