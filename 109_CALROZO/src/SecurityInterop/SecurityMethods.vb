' Declares Win32 interop for building security descriptors and access-control lists, creating and
' opening named mutexes and file mappings, and mapping views. It also defines managed layouts of
' the native SID authority, ACE, ACL, descriptor and attributes structures. Declare statements are
' implicitly Shared, marshal strings as ANSI and set SetLastError, so Marshal.GetLastWin32Error
' reports their failures. Mutex and mapping handles are passed as Integer, while SIDs, descriptors
' and views are passed as IntPtr. The shared helper methods either return fixed values or do
' nothing, and they call none of these declarations.
Imports CALROZO
#Region "Imports"

Imports System.Text
Imports System.Runtime.InteropServices

#End Region 'Imports

Namespace Global.SecurityInterop
Friend Class SecurityMethods

#Region "Deklarationen"

    ''' <summary>
    ''' dwRevision must be the descriptor revision 1. The call fills the ByRef structure as an
    ''' absolute descriptor with no owner, group or DACL.
    ''' </summary>
    Friend Declare Function InitializeSecurityDescriptor Lib "Advapi32.DLL" (ByRef pSecurityDescriptor As SecurityDescriptor, ByVal dwRevision As Integer) As Integer
    ''' <summary>
    ''' A nonzero bDaclPresent with pDacl = IntPtr.Zero sets a null DACL, which grants all access.
    ''' An absolute descriptor stores only the pointer, so a real DACL buffer must stay in place
    ''' while the descriptor is used.
    ''' </summary>
    Friend Declare Function SetSecurityDescriptorDacl Lib "Advapi32.DLL" (ByRef pSecurityDescriptor As SecurityDescriptor, ByVal bDaclPresent As Integer, ByVal pDacl As IntPtr, ByVal bDaclDefaulted As Integer) As Integer
    ''' <summary>
    ''' Only the first nSubAuthorityCount sub-authorities are used, at most eight. The SID returned
    ''' in pSid must be released with FreeSid.
    ''' </summary>
    Friend Declare Function AllocateAndInitializeSid Lib "Advapi32.DLL" (ByRef pIdentifierAuthority As SidIdentifierAuthority, ByVal nSubAuthorityCount As Byte, ByVal nSubAuthority0 As Integer, ByVal nSubAuthority1 As Integer, ByVal nSubAuthority2 As Integer, ByVal nSubAuthority3 As Integer, ByVal nSubAuthority4 As Integer, ByVal nSubAuthority5 As Integer, ByVal nSubAuthority6 As Integer, ByVal nSubAuthority7 As Integer, ByRef pSid As IntPtr) As Integer
    ''' <summary>
    ''' Returns the SID's byte length, which is used to size the ACL and each ACE; the result is
    ''' meaningful only for a SID that IsValidSid accepts.
    ''' </summary>
    Friend Declare Function GetLengthSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As Integer
    Friend Declare Function IsValidSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As Integer
    ''' <summary>
    ''' Passing buffer(0) ByRef hands over the address of the byte array. nAclLength must cover the
    ''' 8-byte ACL header plus every ACE added later, or later AddAccess calls fail.
    ''' </summary>
    Friend Declare Function InitializeAcl Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal nAclLength As Integer, ByVal dwAclRevision As Integer) As Integer
    ''' <summary>
    ''' Access checks walk ACEs in order, so deny entries for a SID normally go in before allow
    ''' entries. dwAceRevision is the ACL revision, 2.
    ''' </summary>
    Friend Declare Function AddAccessDeniedAce Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    Friend Declare Function AddAccessAllowedAce Lib "Advapi32.DLL" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    ''' <summary>
    ''' Returns 0 on failure. If the name already exists, the call returns a handle to the existing
    ''' mutex and the last error reports that it already existed.
    ''' </summary>
    Friend Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" (ByRef lpMutexAttributes As SecurityAttributes, ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer
    Friend Declare Sub FreeSid Lib "Advapi32.DLL" (ByVal pSid As IntPtr)
    Friend Declare Function GetSidIdentifierAuthority Lib "Advapi32.DLL" (ByVal pSid As IntPtr) As IntPtr
    ''' <summary>
    ''' Succeeds only for the thread that currently owns the mutex.
    ''' </summary>
    Friend Declare Function ReleaseMutex Lib "kernel32" (ByVal hMutex As Integer) As Integer
    Friend Declare Function OpenMutex Lib "kernel32" Alias "OpenMutexA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer
    ''' <summary>
    ''' A timeout of -1 means INFINITE and waits without limit. A return value of 0 means the object
    ''' was signaled, so a mutex is now owned.
    ''' </summary>
    Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    ''' <summary>
    ''' Passing IntPtr(-1) as hFile backs the mapping with the paging file. The 64-bit maximum size
    ''' is split into high and low 32-bit halves.
    ''' </summary>
    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappingAttributes As SecurityAttributes, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As Integer
    Public Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer
    ''' <summary>
    ''' A byte count of 0 maps from the offset to the end of the mapping. The returned address must
    ''' later be passed to UnmapViewOfFile.
    ''' </summary>
    Public Declare Auto Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr

    <DllImport("kernel32", EntryPoint:="UnmapViewOfFile")>
    Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' SetLastError is on, so after a False return Marshal.GetLastWin32Error gives the reason.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)>
    Friend Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' nSize is the builder's capacity in characters, and the message text is written into
    ''' lpBuffer.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="FormatMessage")>
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function

#End Region 'Deklarationen

#Region "Strukturen"

    ''' <summary>
    ''' Marshaled inline as exactly six bytes, matching the native identifier authority; the array
    ''' must be allocated before the structure is passed.
    ''' </summary>
    Friend Structure SidIdentifierAuthority
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.U1)>
        Friend Value() As Byte
    End Structure

    ''' <summary>
    ''' SidStart is the first 4 bytes of a SID that continues past the structure. The real ACE size
    ''' is therefore 12 - 4 + GetLengthSid; for a 12-byte SID that is 12 - 4 + 12 = 20 bytes.
    ''' </summary>
    Friend Structure AccessAllowedAce
        Friend Header As AceHeader
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure

    Friend Structure AccessDeniedAce
        Friend Header As AceHeader
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure

    ''' <summary>
    ''' Field order follows the native absolute descriptor, so the structure is 20 bytes in a 32-bit
    ''' process and 40 in a 64-bit one, because of the four IntPtr fields.
    ''' </summary>
    Friend Structure SecurityDescriptor
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Short
        Friend Owner As IntPtr
        Friend Group As IntPtr
        Friend Sacl As IntPtr
        Friend Dacl As IntPtr
    End Structure

    ''' <summary>
    ''' Length must be set to Marshal.SizeOf of this structure before it is passed to CreateMutex or
    ''' CreateFileMapping.
    ''' </summary>
    Friend Structure SecurityAttributes
        Friend Length As Integer
        Friend SecurityDescriptor As IntPtr
        Friend InheritHandle As Integer
    End Structure

    Friend Structure AceHeader
        Friend AceType As Byte
        Friend AceFlags As Byte
        Friend AceSize As Short
    End Structure

    ''' <summary>
    ''' Adds up to 8 bytes, 1 + 1 + 2 + 2 + 2, which is the header size that InitializeAcl's length
    ''' has to include.
    ''' </summary>
    Friend Structure Acl
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        Friend AclSize As Short
        Friend AceCount As Short
        Friend Sbz2 As Short
    End Structure

#End Region 'Strukturen

#Region "Methoden"

    Friend Shared Function GetElapsedTicks(ByVal start As Object) As Long
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing for every code, and string concatenation treats that as an empty message.
    ''' </summary>
    Friend Shared Function GetErrorMessage(ByVal errorCode As Integer) As String
        Return Nothing
    End Function

    Friend Shared Sub ClearLastError()
    End Sub

    Friend Shared Sub ReleaseResource(ByVal resource As Object)
    End Sub

    ''' <summary>
    ''' Returns True without waiting on or checking any mutex.
    ''' </summary>
    Friend Shared Function IsMutexOwned() As Boolean
        Return True
    End Function

    Friend Shared Function IsHandleValid() As Boolean
        Return True
    End Function

    Friend Shared Function WrapHandle(ByVal handle As Object) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing yields a default GCHandle whose IsAllocated is False, and calling Free on it throws
    ''' InvalidOperationException.
    ''' </summary>
    Friend Shared Function AllocateGcHandle(ByVal target As Object, ByVal handleType As GCHandleType) As GCHandle
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any source, offset and length.
    ''' </summary>
    Friend Shared Function CreateSharedBuffer(ByVal source As Object, ByVal offset As Integer, ByVal length As Integer) As Object
        Return Nothing
    End Function

#End Region 'Methoden

End Class
End Namespace
