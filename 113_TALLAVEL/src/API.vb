' Declares Win32 entry points for security descriptors, mutexes and file mappings, and uses the
' file-mapping ones to share fixed-size blocks of 16-bit words with another process by name.
' OpenMemory creates or opens a named mapping backed by the paging file and maps a view of it. If
' the native library or entry point cannot be loaded, it switches to a file-backed
' MemoryMappedFile in the temp folder, and CloseMemory undoes whichever of the two paths was
' taken. CopyToMemory and CopyFromMemory move Short arrays through the view pointer, and the Put
' and Check routines build their word layouts on top of them. One pair of maps (a data block and a
' write box) is started lazily by the write routines, and a second pair per channel is started by
' Start_DRANETRA_Memory; both pairs share the IsInited and ErrorSharedMemory flags.
Imports System.IO
Imports System.Runtime.InteropServices

Class ApiHelper
    ''' <summary>
    ''' Passed ByRef to CreateFileMapping; lpSecurityDescriptor is a 32-bit Integer, so OpenMemory
    ''' stores the address of an unmanaged copy of the descriptor in it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
          Friend Structure SECURITY_ATTRIBUTES
        Friend nLength As Integer
        Friend lpSecurityDescriptor As Integer
        Friend bInheritHandle As Integer
    End Structure

    ''' <summary>
    ''' Filled in place through ByRef by InitializeSecurityDescriptor and SetSecurityDescriptorDacl,
    ''' then copied field by field to unmanaged memory by OpenMemory, so this sequential layout is
    ''' what the native side reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure SECURITY_DESCRIPTOR
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Integer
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
    ''' Only the header of an access control list; the ACEs follow it in the same buffer, which is
    ''' why the ACL imports take the list as the first Byte of a buffer passed ByRef rather than as
    ''' this structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure ACL
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        Friend AclSize As Short
        Friend AceCount As Short
        Friend Sbz2 As Short
    End Structure

    ''' <summary>
    ''' SidStart is only the first four bytes of the SID, which continues in memory past the end of
    ''' the structure.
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
    ''' ByValArray keeps the six authority bytes inline in the structure instead of passing a
    ''' pointer to an array.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure SID_IDENTIFIER_AUTHORITY
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.U1)> _
          Friend Value() As Byte
    End Structure

    Friend Const PAGE_READWRITE As Integer = &H4
    Friend Const SECURITY_WORLD_RID As Integer = &H0
    Friend Const ACL_REVISION As Byte = (2)
    Friend Const WRITE_DAC As Integer = &H40000
    Friend Const WRITE_OWNER As Integer = &H80000
    Friend Const GENERIC_ALL As Integer = &H10000000
    Friend Const SECURITY_DESCRIPTOR_REVISION As Integer = (1)
    Friend Const SYNCHRONIZE As Integer = &H100000
    Friend Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Friend Const MUTANT_QUERY_STATE As Integer = &H1
    ''' <summary>
    ''' 0xF0000 Or 0x100000 Or 0x1 gives 0x1F0001, which combines STANDARD_RIGHTS_REQUIRED,
    ''' SYNCHRONIZE and MUTANT_QUERY_STATE.
    ''' </summary>
    Friend Const MUTEX_ALL_ACCESS As Integer = &HF0000 Or &H100000 Or &H1
    Friend Const MUTEX_MODIFY_STATE As Integer = &H1
    Friend Const STATUS_ABANDONED_WAIT_0 As Integer = &H80
    Friend Const STATUS_WAIT_0 As Integer = &H0
    Friend Const WAIT_TIMEOUT As Integer = &H102
    ''' <summary>
    ''' Evaluates to 0x80, the same value as STATUS_ABANDONED_WAIT_0, just as WAIT_OBJECT_0 equals
    ''' STATUS_WAIT_0.
    ''' </summary>
    Friend Const WAIT_ABANDONED As Integer = &H80 + &H0
    Friend Const WAIT_OBJECT_0 As Integer = &H0
    ''' <summary>
    ''' Passed as the DWORD timeout, -1 becomes 0xFFFFFFFF, so the wait does not time out.
    ''' </summary>
    Friend Const INFINITE As Integer = (-1)
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = 4096 'formats the system error descriptions to text
    ''' <summary>
    ''' GetWin32ErrorMessage ORs these two flags together: 4096 Or 512 = 4608.
    ''' </summary>
    Private Const FORMAT_MESSAGE_IGNORE_INSERTS As Integer = 512

    ''' <summary>
    ''' Each import returns the native BOOL as an Integer that is nonzero on success. SetLastError
    ''' lets Marshal.GetLastWin32Error read the failure code afterwards, and ExactSpelling binds the
    ''' literal EntryPoint without adding an A or W suffix.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="InitializeSecurityDescriptor", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function InitializeSecurityDescriptor(ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Integer) As Integer
    End Function

    ''' <summary>
    ''' OpenMemory passes bDaclPresent = 0 with a zero pDacl, which leaves the descriptor without a
    ''' DACL.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="SetSecurityDescriptorDacl", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function SetSecurityDescriptorDacl(ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Integer, ByVal pDacl As IntPtr, ByVal bDaclDefaulted As Integer) As Integer
    End Function

    ''' <summary>
    ''' nSubAuthorityCount says how many of the eight sub-authority values are used; the SID
    ''' returned through lpPSid is allocated by the system and is released with FreeSid.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="AllocateAndInitializeSid", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function AllocateAndInitializeSid(ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, ByVal nSubAuthorityCount As Byte, ByVal nSubAuthority0 As Integer, ByVal nSubAuthority1 As Integer, ByVal nSubAuthority2 As Integer, ByVal nSubAuthority3 As Integer, ByVal nSubAuthority4 As Integer, ByVal nSubAuthority5 As Integer, ByVal nSubAuthority6 As Integer, ByVal nSubAuthority7 As Integer, ByRef lpPSid As IntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="GetLengthSid", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function GetLengthSid(ByVal pSid As IntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="IsValidSid", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function IsValidSid(pSid As System.IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Declaring pAcl as ByRef Byte lets a caller pass the first element of a byte array of
    ''' nAclLength bytes, so the native side receives the address of that buffer.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="InitializeAcl", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function InitializeAcl(ByRef pAcl As Byte, ByVal nAclLength As Integer, ByVal dwAclRevision As Integer) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="AddAccessDeniedAce", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function AddAccessDeniedAce(ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="AddAccessAllowedAce", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
Friend Shared Function AddAccessAllowedAce(ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' VBByRefStr passes the name as an ANSI buffer by reference to the A entry point; the handle
    ''' comes back as an Integer and is 0 on failure.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="CreateMutexA", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
        Friend Shared Function CreateMutex(ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpName As String) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="FreeSid", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
        Friend Shared Sub FreeSid(ByVal pSid As IntPtr)
    End Sub

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="GetSidIdentifierAuthority", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Friend Shared Function GetSidIdentifierAuthority(ByRef pSid As IntPtr) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="ReleaseMutex", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
    Friend Shared Function ReleaseMutex(ByVal hMutex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns 0 when no mutex with that name can be opened with the requested access.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="OpenMutexA", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
    Friend Shared Function OpenMutex(ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpName As String) As Integer
    End Function

    ''' <summary>
    ''' The result is compared with WAIT_OBJECT_0, WAIT_ABANDONED or WAIT_TIMEOUT; dwMilliseconds
    ''' may be INFINITE.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="WaitForSingleObject", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
   Friend Shared Function WaitForSingleObject(ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    End Function

    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappigAttributes As SECURITY_ATTRIBUTES, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpName As String) As Integer

    Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpName As String) As Integer

    ''' <summary>
    ''' Returns the base address of the view, or IntPtr.Zero on failure, which OpenMemory checks
    ''' before the copy routines use the pointer.
    ''' </summary>
    Public Declare Auto Function MapViewOfFile Lib "kernel32" (ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr

    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="UnmapViewOfFile")> _
    Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Takes an IntPtr, so CloseMemory wraps the Integer mapping handle in a new IntPtr before
    ''' calling it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)> _
    Friend Shared Function CloseHandle(ByVal hFile As IntPtr) As Boolean
    End Function

    ' Helper Function from KB article
    <System.Runtime.InteropServices.DllImport("kernel32", EntryPoint:="FormatMessage")> _
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function

    ' Workaround function
    Friend Shared Function VarPtr(ByVal o As Object) As Integer
        Dim hndl As System.Runtime.InteropServices.GCHandle
        Dim ptr As System.IntPtr
        Dim i As Integer
        ' Pins o only long enough to read its address and converts it to a 32-bit Integer;
        ' GCHandle.Alloc with Pinned raises ArgumentException for objects whose contents are not
        ' blittable.
        hndl = System.Runtime.InteropServices.GCHandle.Alloc(o, System.Runtime.InteropServices.GCHandleType.Pinned)
        ptr = hndl.AddrOfPinnedObject()
        i = ptr.ToInt32()
        hndl.Free()
        Return i
    End Function

    ''' <summary>
    ''' Turns a Win32 error code, such as the Marshal.GetLastWin32Error value read in OpenMemory,
    ''' into the system's message text.
    ''' </summary>
    Friend Shared Function GetWin32ErrorMessage(ByVal lcError As Integer) As String
        ' Create the error description

        Dim MessageBuffer As New System.Text.StringBuilder(1024)
        Dim dwBufferLength As Integer
        Dim dwFormatFlags As Integer

        dwFormatFlags = FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_IGNORE_INSERTS
        ' FormatMessage returns the number of characters written, excluding the terminator, or 0
        ' on failure, so an unknown code yields an empty string through ToString(0, 0). Language 0
        ' lets the system choose the language, and 1024 matches the builder's capacity.
        dwBufferLength = FormatMessage(dwFormatFlags, IntPtr.Zero, lcError, 0, MessageBuffer,
                                       1024, IntPtr.Zero)

        ' System messages normally end with CR LF, and that line break stays in the returned text.
        Return MessageBuffer.ToString(0, dwBufferLength)
    End Function

End Class

Module ModSharedMemory

    ''' <summary>
    ''' MemoryMap is a value type, so OpenMemory, CloseMemory and the copy routines take it ByRef;
    ''' that way the handles and pointers they set are written back into the module field that was
    ''' passed.
    ''' </summary>
    Structure MemoryMap
        Dim strName As String
        Dim MemoryLength As Integer
        ''' <summary>
        ''' Set only on the native path; objMapDatei and objMapView are set only on the file
        ''' fallback, and CloseMemory picks its path by whether objMapView is Nothing.
        ''' </summary>
        Dim intMapHandle As Integer
        ''' <summary>
        ''' Base address used by both copy routines; IntPtr.Zero means not mapped, and the copies
        ''' then return without doing anything.
        ''' </summary>
        Dim objMapViewPointer As IntPtr
        Dim objMapDatei As IO.MemoryMappedFiles.MemoryMappedFile    'ohne kernel32 (Mono): Datei-Map im Temp-Ordner, die beide Prozesse teilen
        Dim objMapView As IO.MemoryMappedFiles.MemoryMappedViewAccessor
    End Structure
    ''' <summary>
    ''' The data block and the write box opened by StartSharedMemory under fixed names, so another
    ''' process using the same names sees the same memory.
    ''' </summary>
    Private MemoryMap_VDF As MemoryMap
    Private MemoryMap_Sonstiges As MemoryMap
    Private MemoryMap_Ereigniss As MemoryMap
    Private dranetra_memory As String
    ''' <summary>
    ''' Shared by both map pairs: either start routine sets it, and either stop routine clears it.
    ''' </summary>
    Private IsInited As Boolean = False
    ''' <summary>
    ''' Set on any open failure and never cleared in this module, so after a failure
    ''' StartSharedMemory returns at once on every later call.
    ''' </summary>
    Private ErrorSharedMemory As Boolean = False

    ''' <summary>
    ''' Per-channel pair opened by Start_DRANETRA_Memory, with names built from a prefix and the
    ''' channel number.
    ''' </summary>
    Private MemoryMap_DRANETRA As MemoryMap
    Private MemoryMap_DRANETRA_CB As MemoryMap

    ''' <summary>
    ''' Opens the channel's data map and write box, named for example with a suffix of "_3" and, for
    ''' the second map, "_CB3" when Channelnr is 3. The result is a boxed Not ErrorSharedMemory;
    ''' because that flag is shared and never cleared, an earlier failure of either pair makes this
    ''' return False even when both opens succeed now.
    ''' </summary>
    Function Start_DRANETRA_Memory(Channelnr As Integer) As Object

        MemoryMap_DRANETRA.strName = "DRANETRA_" + Channelnr.ToString
        ' 64 * 1024 * 2 + 512 = 131584 bytes, room for 65536 Shorts plus 512 bytes.
        MemoryMap_DRANETRA.MemoryLength = 64 * 1024 * 2 + 512
        If OpenMemory(MemoryMap_DRANETRA) = False Then
            ErrorSharedMemory = True
        End If

        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB" + Channelnr.ToString
        ' 5000 * 2 = 10000 bytes, which is 5000 Shorts.
        MemoryMap_DRANETRA_CB.MemoryLength = 5000 * 2     'Vorsicht Length in Bytes
        ' IsInited depends only on the second map, so a failure of the first map can leave
        ' IsInited True and ErrorSharedMemory True at the same time.
        If OpenMemory(MemoryMap_DRANETRA_CB) = True Then
            IsInited = True
        Else
            ErrorSharedMemory = True
            DebugMeldung("Error creating WriteBox !")
        End If

        Return (Not ErrorSharedMemory)
    End Function
    ''' <summary>
    ''' Closes the channel maps only while IsInited is set and returns True in every case; since
    ''' IsInited is shared, this also marks the other pair as not initialized.
    ''' </summary>
    Function Stop_DRANETRA_Memory() As Object

        If IsInited = True Then
            CloseMemory(MemoryMap_DRANETRA)
            CloseMemory(MemoryMap_DRANETRA_CB)
            IsInited = False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Idempotent start: it sets each map's name and length before calling OpenMemory, because that
    ''' length sizes both the mapping and the view.
    ''' </summary>
    Sub StartSharedMemory()

        Try

            If IsInited = True Then Exit Sub
            If ErrorSharedMemory Then Exit Sub

            MemoryMap_VDF.strName = "LANNETEC_VDF_COPY"
            MemoryMap_VDF.MemoryLength = 64 * 1024 * 2 + 512
            If OpenMemory(MemoryMap_VDF) = False Then
                ErrorSharedMemory = True
            End If

            MemoryMap_Ereigniss.strName = "LANNETEC_VDF_WR_BOX"
            MemoryMap_Ereigniss.MemoryLength = 5000 * 2     'Vorsicht Length in Bytes
            ' As in Start_DRANETRA_Memory, only the write box decides IsInited; a failed data
            ' block is recorded only in ErrorSharedMemory.
            If OpenMemory(MemoryMap_Ereigniss) = True Then
                IsInited = True
            Else
                ErrorSharedMemory = True
                DebugMeldung("Error creating WriteBox !")
            End If

        Catch ex As Exception
            ' Any exception here marks shared memory as failed for the rest of the run.
            ErrorSharedMemory = True
            DebugMeldung("Error Start VDF Shared Memory:" & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Closes the fixed-name pair only while IsInited is set, then clears the shared flag.
    ''' </summary>
    Sub EndSharedMemory()
        If IsInited = True Then
            CloseMemory(MemoryMap_VDF)
            CloseMemory(MemoryMap_Ereigniss)
            IsInited = False
        End If
    End Sub
    ''' <summary>
    ''' Posts a box with word 0 = 1 and word 2 = Value, then writes all 5000 words of the write box
    ''' from offset 0.
    ''' </summary>
    Sub PutWriteBox(Value As Integer)

        If IsInited = False Then
            StartSharedMemory()
        End If

        ' A Static array is sized once, on the first call, from MemoryMap_Ereigniss.MemoryLength,
        ' so StartSharedMemory must run before this line. With 10000 the array has 10001 elements,
        ' and (10001 - 1) / 2 = 5000 Shorts = 10000 bytes, exactly the map. The other words keep
        ' whatever this array held from earlier calls.
        Static tmp_box(MemoryMap_Ereigniss.MemoryLength) As Short    'VDF+WriteBox

        tmp_box(0) = 1
        tmp_box(2) = Value
        CopyToMemory(MemoryMap_Ereigniss, tmp_box, 0, (tmp_box.Length - 1) / 2)

    End Sub

    ''' <summary>
    ''' Fills the data block with a fixed value, publishes it, and then processes any pending
    ''' write-box requests.
    ''' </summary>
    Sub PutVDF_To_Memory()

        Dim i As Integer


        If IsInited = False Then
            StartSharedMemory()
        End If

        ' An upper bound of 65792 gives 65793 elements; 65792 Shorts are 131584 bytes, the full
        ' length of the data map.
        Static tmp_box(65792) As Short    'VDF+WriteBox

        ' Each row writes 256 words and then skips one, so row y starts at index y * 257; for
        ' example, row 1 starts at 257, and index 256 is never written. The copy below sends the
        ' first 65536 words (131072 bytes) from offset 0 and leaves the last 512 bytes of the map
        ' as they were.
        For y As Integer = 0 To 256 - 1
            For x As Integer = 0 To 256 - 1
                tmp_box(i) = 4711
                i = i + 1
            Next
            i = i + 1
        Next

        'Array in den Shared Memory schreiben
        CopyToMemory(MemoryMap_VDF, tmp_box, 0, 64 * 1024)

        ' Runs after the data block is written, so requests are handled on each publish.
        Check_WriteBox()

    End Sub

    ''' <summary>
    ''' Reads the whole write box, walks its records, and then clears word 0 so the writer can see
    ''' that the box was consumed.
    ''' </summary>
    Sub Check_WriteBox()
        Dim Anzahl As Integer
        ' Sized once on the first call, from whatever MemoryLength is at that moment, just like
        ' the array in PutWriteBox.
        Static tmp_box(MemoryMap_Ereigniss.MemoryLength) As Short

        ' When the copy is skipped, because of the Busy guard or a zero pointer, the array keeps
        ' its previous contents and those are parsed instead.
        CopyFromMemory(MemoryMap_Ereigniss, tmp_box, 0, (tmp_box.Length - 1) / 2)
        Anzahl = tmp_box(0)

        If Anzahl > 0 Then
            ' Word 1 holds the channel; records start at word 2.
            Dim Kanal As Integer = tmp_box(1)
            Dim n As Integer = 1
            Dim Offset As Integer
            Dim BitCount As Integer
            Dim Value As Integer
            Dim Current_Value As Integer

            ' Each record is Process_ID, Global_ID, Offset and BitCount, followed by its value
            ' words, and word 0 bounds the last word index used. For example, one record with a
            ' single value word ends at word 6, so a word 0 of 6 stops after it. A box from
            ' PutWriteBox, with word 0 = 1, passes the If but runs no iteration and is simply
            ' cleared.
            Do While n < (Anzahl) AndAlso n + 4 < tmp_box.Length
                n = n + 1
                Dim Process_ID As Integer = tmp_box(n)
                n = n + 1
                Dim Global_ID As Integer = tmp_box(n)
                n = n + 1
                Offset = tmp_box(n)
                n = n + 1
                BitCount = tmp_box(n)

                ' Fields narrower than 16 bits carry exactly one value word. The Offset range 0 to
                ' 255 and BitCount >= 0 checks keep Convert.ToByte from throwing OverflowException
                ' in the SetBits16 call.
                If BitCount < 16 Then
                    ' Stops parsing instead of reading past the end of the array when the value
                    ' word would fall outside it.
                    If n + 1 >= tmp_box.Length Then Exit Do
                    n = n + 1
                    Dim tmp As Integer = tmp_box(n)
                    If BitCount = 1 Then
                        Value = Math.Abs(Current_Value)
                    ElseIf Offset >= 0 AndAlso Offset <= Byte.MaxValue AndAlso BitCount >= 0 Then
                        Dim New_Value As Integer = SetBits16(Convert.ToInt16(Value), Convert.ToInt16(tmp), Convert.ToByte(Offset), Convert.ToByte(BitCount))
                    End If

                Else
                    'Wandlung des tmp_box in eine Variable

                    Dim Value_Anzahl As Integer = BitCount \ 16

                    ' BitCount \ 16 is integer division, so 32 gives 2 value words and 20 gives 1;
                    ' the guard keeps all of those words inside the array.
                    If n + Value_Anzahl >= tmp_box.Length Then Exit Do

                    If Value_Anzahl <> 1 Then

                        ' Declaring Value_Anzahl as the upper bound gives Value_Anzahl + 1
                        ' elements, and the loop fills them from index 0.
                        Dim tmp2(Value_Anzahl) As Integer

                        For x As Integer = 1 To Value_Anzahl
                            n = n + 1
                            tmp2(x - 1) = tmp_box(n)
                        Next

                    End If

                End If


            Loop
            ' Only word 0 is zeroed and written back (offset 0, length 1), which acknowledges the
            ' box without rewriting the records.
            tmp_box(0) = 0
            CopyToMemory(MemoryMap_Ereigniss, tmp_box, 0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Creates or opens the named mapping and maps the whole of it. It returns True on success and
    ''' False when the view cannot be mapped or an error is logged; if kernel32 or an entry point is
    ''' missing, it returns the result of the file fallback instead.
    ''' </summary>
    Function OpenMemory(ByRef pMemoryMap As MemoryMap) As Boolean
        Dim mMemorySecurityAttributes As APIHelper.SECURITY_ATTRIBUTES
        Dim SecDescriptor As APIHelper.SECURITY_DESCRIPTOR

        Try
            ' 1 is SECURITY_DESCRIPTOR_REVISION; the return values of this call and the next are
            ' not checked.
            Call APIHelper.InitializeSecurityDescriptor(SecDescriptor, 1)
            Call APIHelper.SetSecurityDescriptorDacl(SecDescriptor, 0, New System.IntPtr(0), 0)

            mMemorySecurityAttributes = New APIHelper.SECURITY_ATTRIBUTES

            ' The native side uses nLength to know the structure size, so it must be the marshaled
            ' size of SECURITY_ATTRIBUTES.
            mMemorySecurityAttributes.nLength = Marshal.SizeOf(mMemorySecurityAttributes)
            mMemorySecurityAttributes.bInheritHandle = 0
            ' The unmanaged copy of the descriptor is needed only during CreateFileMapping and is
            ' freed right after that call.
            Dim pSecDescriptor As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(SecDescriptor))
            Marshal.StructureToPtr(SecDescriptor, pSecDescriptor, False)
            mMemorySecurityAttributes.lpSecurityDescriptor = pSecDescriptor.ToInt32()
            ' A file handle of -1 backs the mapping with the paging file. The maximum size is
            ' split into high 0 and low MemoryLength, and if a mapping with this name already
            ' exists it is opened instead, so processes that use the same name share the memory.
            pMemoryMap.intMapHandle = APIHelper.CreateFileMapping(New IntPtr(-1), mMemorySecurityAttributes, APIHelper.PAGE_READWRITE, 0, pMemoryMap.MemoryLength, pMemoryMap.strName)
            Marshal.FreeHGlobal(pSecDescriptor)
            If pMemoryMap.intMapHandle = 0 Then
                ' This exception is caught by the general Catch below, so the error is logged and
                ' the function returns False.
                Throw New IOException("CreateFileMapping failed: " & APIHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error))
            End If
            Const FILE_MAP_ALL_ACCESS As Integer = &HF001F
            ' Offset 0 and a length of MemoryLength map the entire object, which keeps every
            ' Offset * 2 that the copy routines compute within the view.
            pMemoryMap.objMapViewPointer = APIHelper.MapViewOfFile(pMemoryMap.intMapHandle, FILE_MAP_ALL_ACCESS, 0, 0, pMemoryMap.MemoryLength)

            If Equals(pMemoryMap.objMapViewPointer, IntPtr.Zero) Then
                ' Releases the mapping handle so a failed view does not leave the mapping object
                ' open.
                CloseMemory(pMemoryMap)
                Return False
            End If
            Return True
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return OpenMemoryDatei(pMemoryMap)
        Catch ex As Exception
            DebugMeldung("Error OpenMemory" & ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' Maps a file in the temp folder named after strName, with no map name, so sharing happens
    ''' through the file itself. OpenOrCreate keeps existing contents, a capacity of MemoryLength
    ''' grows a smaller file, and any exception is logged and returns False.
    ''' </summary>
    Private Function OpenMemoryDatei(ByRef pMemoryMap As MemoryMap) As Boolean
        Try
            Dim Datei As String = Path.Combine(Path.GetTempPath(), pMemoryMap.strName)
            pMemoryMap.objMapDatei = IO.MemoryMappedFiles.MemoryMappedFile.CreateFromFile(Datei, FileMode.OpenOrCreate, Nothing, pMemoryMap.MemoryLength)
            pMemoryMap.objMapView = pMemoryMap.objMapDatei.CreateViewAccessor(0, pMemoryMap.MemoryLength)
            ' The view handle points at the page-aligned start of the mapping, and PointerOffset
            ' adds the distance to the requested offset 0, so the stored pointer addresses byte 0
            ' of the view.
            pMemoryMap.objMapViewPointer = pMemoryMap.objMapView.SafeMemoryMappedViewHandle.DangerousGetHandle() + CInt(pMemoryMap.objMapView.PointerOffset)
            Return True
        Catch ex As Exception
            DebugMeldung("Error OpenMemory" & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The file fallback is recognized by a non-Nothing objMapView; otherwise the native handle and
    ''' view are released.
    ''' </summary>
    Sub CloseMemory(ByRef pMemoryMap As MemoryMap)
        Try
            If pMemoryMap.objMapView IsNot Nothing Then
                ' The view is disposed before the file it was created from.
                pMemoryMap.objMapView.Dispose()
                pMemoryMap.objMapDatei.Dispose()
                pMemoryMap.objMapView = Nothing
                pMemoryMap.objMapViewPointer = IntPtr.Zero
                Exit Sub
            End If
            ' The handle is closed before unmapping; on Win32 a mapped view keeps the mapping
            ' object alive until the view itself is unmapped.
            APIHelper.CloseHandle(New System.IntPtr(pMemoryMap.intMapHandle))
            If Not Equals(pMemoryMap.objMapViewPointer, IntPtr.Zero) Then
                APIHelper.UnmapViewOfFile(pMemoryMap.objMapViewPointer)
                pMemoryMap.objMapViewPointer = IntPtr.Zero
            End If
        Catch ex As Exception
            DebugMeldung("Error CloseMemory" & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Copies Length Shorts from map byte Offset * 2 into iArray starting at index Offset, the same
    ''' offset on both sides, so array element k always matches bytes 2k and 2k + 1. For example,
    ''' Offset 3 and Length 2 copy bytes 6 to 9 into iArray(3) and iArray(4).
    ''' </summary>
    Sub CopyFromMemory(ByRef pMemoryMap As MemoryMap, ByRef iArray() As Short, Offset As Integer, Length As Integer)
        ' One flag is shared by every caller of this routine: a call made while another is running
        ' returns without copying. Exit Sub inside the Try still runs Finally, so Busy is always
        ' reset.
        Static Busy As Boolean = False

        If Busy = True Then Exit Sub
        Busy = True

        Try

            If pMemoryMap.objMapViewPointer = IntPtr.Zero Then Exit Sub
            System.Runtime.InteropServices.Marshal.Copy(pMemoryMap.objMapViewPointer + (Offset * 2), iArray, Offset, Length)

        Catch ex As Exception
            ' An array range overflow from Marshal.Copy lands here and is logged together with the
            ' computed address, the offset and the length.
            Dim Text As String = ""
            Text = Text & (pMemoryMap.objMapViewPointer + (Offset * 2)).ToString
            Text = Text & " "
            Text = Text & Offset.ToString
            Text = Text & " "
            Text = Text & Length.ToString
            DebugMeldung("Error CopyFromMemory" & ex.ToString & vbCrLf & Text)
        Finally
            Busy = False
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of CopyFromMemory: iArray elements Offset to Offset + Length - 1 go to map bytes
    ''' starting at Offset * 2.
    ''' </summary>
    Sub CopyToMemory(ByRef pMemoryMap As MemoryMap, ByRef iArray() As Short, Offset As Integer, Length As Integer)
        ' Separate from the flag in CopyFromMemory, so a read and a write are not blocked by each
        ' other.
        Static Busy As Boolean = False

        If Busy = True Then Exit Sub
        Busy = True
        Try

            If pMemoryMap.objMapViewPointer = IntPtr.Zero Then Exit Sub
            ' Write data to shared memory
            System.Runtime.InteropServices.Marshal.Copy(iArray, Offset, pMemoryMap.objMapViewPointer + (Offset * 2), Length)

        Catch ex As Exception
            Dim Text As String = ""
            Text = Text & (pMemoryMap.objMapViewPointer + (Offset * 2)).ToString
            Text = Text & " "
            Text = Text & Offset.ToString
            Text = Text & " "
            Text = Text & Length.ToString
            DebugMeldung("Error CopyToMemory" & ex.ToString & vbCrLf & Text)
        Finally
            Busy = False
        End Try
    End Sub
    ''' <summary>
    ''' Every error and status message in this module is passed here.
    ''' </summary>
    Private Sub DebugMeldung(Instring As String)
    End Sub

End Module
