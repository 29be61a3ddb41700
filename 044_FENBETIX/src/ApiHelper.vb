' Collects Win32 declarations and small wrappers for the program's interprocess code. It holds a
' pinned-address helper and a system error-message formatter. It also holds constants for access
' rights, wait results and security revisions, and structures laid out to match native security
' and ACL records. The imports cover building security descriptors and SIDs, creating, opening and
' waiting on named mutexes, and creating and mapping named file-mapping sections. The members
' share no state and each call stands alone; handles and pointers travel as Int32 or IntPtr
' exactly as each declaration gives them.
Option Strict On
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Friend Class ApiHelper 
    ' Some helper functions to emulate Visual Basic functionalities 

    ' Get the pointer to a variable 
    Friend Shared Function VarPtr(ByVal o As Object) As Integer
        ' Pins the object so the garbage collector cannot move it while its address is read, takes
        ' that address as a 32-bit integer, then frees the handle before returning.
        Dim gch As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
        Dim ptr As Integer = gch.AddrOfPinnedObject.ToInt32
        gch.Free()
        Return ptr
    End Function

    ' Get error message from system 
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = 4096
    Private Const FORMAT_MESSAGE_IGNORE_INSERTS As Integer = 512
    ''' <summary>
    ''' Called with no source module and no argument array, which FORMAT_MESSAGE_IGNORE_INSERTS
    ''' allows because placeholders in the message are left untouched.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="FormatMessage")>
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function
    Friend Shared Function GetWin32ErrorMessage(ByVal lcError As Integer) As String
        Dim sb As New Text.StringBuilder(1024)
        ' Asks the system message table for the text of the given error code, writing into a
        ' 1024-character buffer; language 0 lets the system choose the language.
        Dim count As Integer = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_IGNORE_INSERTS, IntPtr.Zero, lcError, 0, sb, 1024, IntPtr.Zero)
        ' FormatMessage returns the number of characters written, so the text is cut to that
        ' length; when the lookup fails the count is 0 and an empty string is returned.
        Return sb.ToString(0, count)
    End Function
    Friend Const PAGE_READWRITE As Int32 = 4
    Friend Const SECURITY_WORLD_RID As Int32 = 0
    Friend Const ACL_REVISION As Byte = 2
    Friend Const WRITE_DAC As Int32 = &H40000
    Friend Const WRITE_OWNER As Int32 = &H80000
    Friend Const GENERIC_ALL As Int32 = &H10000000
    Friend Const SECURITY_DESCRIPTOR_REVISION As Int32 = 1
    Friend Const SYNCHRONIZE As Int32 = &H100000
    Friend Const STANDARD_RIGHTS_REQUIRED As Int32 = &HF0000
    Friend Const MUTANT_QUERY_STATE As Int32 = &H1
    Friend Const MUTEX_ALL_ACCESS As Int32 = 2031617
    Friend Const MUTEX_MODIFY_STATE As Int32 = &H1
    ''' <summary>
    ''' STATUS_ABANDONED_WAIT_0 and WAIT_ABANDONED share one value, as do STATUS_WAIT_0 and
    ''' WAIT_OBJECT_0, so either name can test a WaitForSingleObject result.
    ''' </summary>
    Friend Const STATUS_ABANDONED_WAIT_0 As Int32 = &H80
    Friend Const STATUS_WAIT_0 As Int32 = &H0
    Friend Const WAIT_TIMEOUT As Int32 = &H102
    Friend Const WAIT_ABANDONED As Int32 = &H80
    Friend Const WAIT_OBJECT_0 As Int32 = &H0
    ''' <summary>
    ''' -1 has the same bits as the unsigned all-ones value that WaitForSingleObject treats as
    ''' waiting without a timeout.
    ''' </summary>
    Friend Const INFINITE As Int32 = -1
    ''' <summary>
    ''' Mirrors the native record with the descriptor pointer held as Int32; nLength is expected to
    ''' hold the structure's size when passed to CreateMutex or CreateFileMapping.
    ''' </summary>
    Friend Structure SECURITY_ATTRIBUTES
        Friend nLength As Int32
        Friend lpSecurityDescriptor As Int32
        Friend bInheritHandle As Int32
    End Structure
    Friend Structure SID_IDENTIFIER_AUTHORITY
        ''' <summary>
        ''' Marshalled as exactly six bytes inline, so the array needs six elements when passed to
        ''' AllocateAndInitializeSid.
        ''' </summary>
        <MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6, arraysubtype:=Runtime.InteropServices.UnmanagedType.U1)> Friend Value() As Byte
    End Structure
    ''' <summary>
    ''' Passed ByRef to InitializeSecurityDescriptor and SetSecurityDescriptorDacl, which fill its
    ''' fields in place.
    ''' </summary>
    Friend Structure SECURITY_DESCRIPTOR
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Int32
        Friend Owner As Int32
        Friend Group As Int32
        Friend Sacl As ACL
        Friend Dacl As ACL
    End Structure
    Friend Structure ACL
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        ''' <summary>
        ''' AclSize is the total byte size of the list, header and entries together.
        ''' </summary>
        Friend AclSize As Int16
        Friend AceCount As Int16
        Friend Sbz2 As Int16
    End Structure
    Friend Structure ACCESS_ALLOWED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Int32
        ''' <summary>
        ''' SidStart marks where the SID begins inside the entry; the rest of the SID's bytes follow
        ''' it in the native buffer.
        ''' </summary>
        Friend SidStart As Int32
    End Structure
    Friend Structure ACCESS_DENIED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Int32
        Friend SidStart As Int32
    End Structure
    Friend Structure ACE_HEADER
        Friend AceStructure As Byte
        Friend AceFlags As Byte
        Friend AceSize As Int16
    End Structure
    Friend Declare Function InitializeSecurityDescriptor Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Int32) As Int32
    Friend Declare Function SetSecurityDescriptorDacl Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Int32, ByVal pDacl As IntPtr, ByVal bDaclDefaulted As Int32) As Int32
    ''' <summary>
    ''' Builds a SID from the authority and up to eight sub-authorities, of which only the first
    ''' nSubAuthorityCount are used; the SID returned through lpPSid is released with FreeSid.
    ''' </summary>
    Friend Declare Function AllocateAndInitializeSid Lib "advapi32.dll" (ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, ByVal nSubAuthorityCount As Byte, ByVal nSubAuthority0 As Int32, ByVal nSubAuthority1 As Int32, ByVal nSubAuthority2 As Int32, ByVal nSubAuthority3 As Int32, ByVal nSubAuthority4 As Int32, ByVal nSubAuthority5 As Int32, ByVal nSubAuthority6 As Int32, ByVal nSubAuthority7 As Int32, ByRef lpPSid As IntPtr) As Int32
    Friend Declare Function GetLengthSid Lib "advapi32.dll" (ByVal pSid As IntPtr) As Int32
    Friend Declare Function IsValidSid Lib "advapi32.dll" (ByVal pSid As IntPtr) As Int32
    ''' <summary>
    ''' These ACL imports take the first byte of a byte array ByRef, so the native side receives the
    ''' array's buffer address; nAclLength has to cover the header, every entry and its SID.
    ''' </summary>
    Friend Declare Function InitializeAcl Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal nAclLength As Int32, ByVal dwAclRevision As Int32) As Int32
    Friend Declare Function AddAccessDeniedAce Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal dwAceRevision As Int32, ByVal AccessMask As Int32, ByVal pSid As IntPtr) As Int32
    Friend Declare Function AddAccessAllowedAce Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal dwAceRevision As Int32, ByVal AccessMask As Int32, ByVal pSid As IntPtr) As Int32
    ''' <summary>
    ''' The ANSI aliases here and below receive lpName as an ANSI string and return handles as
    ''' Int32.
    ''' </summary>
    Friend Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" (ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Int32, ByVal lpName As String) As Int32
    Friend Declare Sub FreeSid Lib "advapi32.dll" (ByVal pSid As IntPtr)
    Friend Declare Function GetSidIdentifierAuthority Lib "advapi32.dll" (ByVal pSid As IntPtr) As IntPtr
    Friend Declare Function ReleaseMutex Lib "kernel32" (ByVal hMutex As Int32) As Int32
    Friend Declare Function OpenMutex Lib "kernel32" Alias "OpenMutexA" (ByVal dwDesiredAccess As Int32, ByVal bInheritHandle As Int32, ByVal lpName As String) As Int32
    Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Int32, ByVal dwMilliseconds As Int32) As Int32
    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappigAttributes As SECURITY_ATTRIBUTES, ByVal flProtect As Int32, ByVal dwMaximumSizeHigh As Int32, ByVal dwMaximumSizeLow As Int32, ByVal lpName As String) As Int32
    Public Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Int32, ByVal bInheritHandle As Int32, ByVal lpName As String) As Int32
    ''' <summary>
    ''' The view stays mapped until UnmapViewOfFile is called with the returned address.
    ''' </summary>
    Public Declare Auto Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Int32, ByVal dwDesiredAccess As Int32, ByVal dwFileOffsetHigh As Int32, ByVal dwFileOffsetLow As Int32, ByVal dwNumberOfBytesToMap As Int32) As IntPtr
    <DllImport("kernel32", EntryPoint:="UnmapViewOfFile")>
    Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' SetLastError lets a caller read the failure code through Marshal.GetLastWin32Error and pass
    ''' it to GetWin32ErrorMessage.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)>
    Friend Shared Function CloseHandle(ByVal hFile As IntPtr) As Boolean
    End Function
End Class
