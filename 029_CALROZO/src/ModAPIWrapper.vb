' Declares the native entry points a .NET program needs to drive Windows from managed code, mostly
' in pairs: a WinCE_ version bound to coredll.dll, ceshell.dll or toolhelp.dll for Windows CE
' devices, and a Win32_ version bound to user32, kernel32, gdi32, winmm or iphlpapi for desktop
' Windows. The module holds no dispatch logic, so callers must pick the variant for the platform
' they run on. A CE export called on the desktop fails with DllNotFoundException or
' EntryPointNotFoundException the first time it is invoked. The structures and enums define the
' memory layouts those calls marshal. Many calls hand out native handles (files, processes,
' snapshots, device contexts, GDI objects, clipboard memory) that the caller owns until passing
' them to the matching close, release or free function declared alongside.
Imports System.Windows.Forms

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' As a Module, every member is shared and reachable from the rest of the project without
''' qualifying it by the module name.
''' </summary>
Module ModAPIWrapper

    Private iPid As Integer
    Private ZuSuchen_hwnd As Integer
    Private ZuSuchen_name As String
    Public HWND_TOPMOST As IntPtr
    Public HWND_NOTOPMOST As IntPtr
    Public HWND_TOP As IntPtr
    Public HWND_BOTTOM As IntPtr
    Public SRCCOPY As Integer

    ''' <summary>
    ''' Native layout of SECURITY_ATTRIBUTES, and nLength must hold its marshaled size. The
    ''' CreateFile and CreateProcess declarations below take attributes as IntPtr. To pass this
    ''' structure, copy it to unmanaged memory with Marshal.StructureToPtr first, or pass
    ''' IntPtr.Zero for default security.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As IntPtr
        Public bInheritHandle As Boolean
    End Structure
    ''' <summary>
    ''' Filled in through the ByRef last argument of CreateProcess. hProcess and hThread are open
    ''' handles owned by the caller and must each be closed with CloseHandle. Before that, hProcess
    ''' can be passed to WaitForSingleObject to block until the child exits.
    ''' </summary>
    Public Structure PROCESS_INFORMATION
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public dwProcessID As Integer
        Public dwThreadID As Integer
    End Structure
    ''' <summary>
    ''' Receives screen coordinates from GetCursorPos; its two 32-bit fields match the 8-byte native
    ''' POINT layout.
    ''' </summary>
    Public Structure PointApi
        Public x As Integer
        Public y As Integer
    End Structure

    ''' <summary>
    ''' Reference-type copy of the PROCESS_INFORMATION fields. As a class it cannot stand in for the
    ''' structure in the ByRef CreateProcess parameter, so values are copied over after the call.
    ''' </summary>
    Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class
    ''' <summary>
    ''' Eight 4-byte fields, 32 bytes in all, in the order GlobalMemoryStatus writes them. They are
    ''' UInteger so that sizes above 2 GB, such as 3,221,225,472 bytes of virtual space, are not
    ''' read back as negative numbers.
    ''' </summary>
    Public Structure MEMORY_STATUS
        Public dwLength As UInteger
        Public dwMemoryLoad As UInteger
        Public dwTotalPhys As UInteger
        Public dwAvailPhys As UInteger
        Public dwTotalPageFile As UInteger
        Public dwAvailPageFile As UInteger
        Public dwTotalVirtual As UInteger
        Public dwAvailVirtual As UInteger
    End Structure
    ''' <summary>
    ''' Indices for GetSystemMetrics: 0 returns the primary screen width in pixels and 1 its height.
    ''' </summary>
    Public Enum SystemMetric
        SM_CXSCREEN = 0
        SM_CYSCREEN = 1
    End Enum
    ''' <summary>
    ''' Values for the second argument of GetWindow, which is declared as lpdwProcessId but receives
    ''' the relationship to follow. GW_HWNDNEXT and GW_HWNDPREV step through siblings in Z order.
    ''' GW_CHILD descends to the topmost child, and GW_OWNER returns the owner rather than the
    ''' parent.
    ''' </summary>
    Public Enum GetWindow_Cmd
        GW_HWNDFIRST = 0
        GW_HWNDLAST = 1
        GW_HWNDNEXT = 2
        GW_HWNDPREV = 3
        GW_OWNER = 4
        GW_CHILD = 5
        GW_ENABLEDPOPUP = 6
    End Enum
    ''' <summary>
    ''' Three Integers in the order the storage device-number query returns them; Friend keeps the
    ''' type inside this assembly.
    ''' </summary>
    Friend Structure STORAGE_DEVICE_NUMBER
        Friend DeviceType As Integer
        Friend DeviceNumber As Integer
        Friend PartitionNumber As Integer
    End Structure
    ''' <summary>
    ''' Unicode layout of the shell file-operation request on Windows CE. pFrom and pTo may hold
    ''' several paths separated by null characters, and the list must end with two nulls. The
    ''' marshaler appends only one, so the string itself must carry a trailing Chr(0). wFunc selects
    ''' copy, move, delete or rename, and fFlags modifies it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure SHFILEOPSTRUCT
        Public hwnd As IntPtr
        Public wFunc As Integer

        <MarshalAs(UnmanagedType.LPWStr)> _
        Public pFrom As String

        <MarshalAs(UnmanagedType.LPWStr)> _
        Public pTo As String

        Public fFlags As Integer
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr

        <MarshalAs(UnmanagedType.LPWStr)> _
        Public lpszProgressTitle As String
    End Structure
    ''' <summary>
    ''' Returns 0 when the operation succeeds. Because the structure is passed ByRef,
    ''' fAnyOperationsAborted is written back, which lets a caller tell a user cancel from a
    ''' completed run.
    ''' </summary>
    <DllImport("ceshell.dll", EntryPoint:="SHFileOperation")> _
    Public Function WinCE_SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    End Function

    ''' <summary>
    ''' Desktop-only synthetic mouse event. Without the absolute flag, dx and dy are relative
    ''' movement. With it they are normalized from 0 to 65535 across the screen, so x = 960 on a
    ''' 1920-pixel-wide screen becomes 960 * 65535 / 1920 ≈ 32767.
    ''' </summary>
    Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' With bRevert 0 the call returns a modifiable copy of the window menu. A nonzero value resets
    ''' the menu to the default and returns zero.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetSystemMenu")> _
    Public Function WinCE_GetSystemMenu(ByVal hwnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetSystemMenu")> _
    Public Function Win32_GetSystemMenu(ByVal hwnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Removes an item from a menu returned by GetSystemMenu. wFlags decides whether nPosition is a
    ''' command ID or a zero-based position. Returns nonzero on success.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RemoveMenu")> _
    Public Function WinCE_RemoveMenu(ByVal hmenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="RemoveMenu")> _
    Public Function Win32_RemoveMenu(ByVal hmenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Windows CE only: restarts the idle countdown that leads to backlight off or suspend. To keep
    ''' the device awake, it must be called again before the shortest configured timeout elapses.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SystemIdleTimerReset")> _
    Public Sub WinCE_SystemIdleTimerReset()

    End Sub
    ''' <summary>
    ''' Reports how Windows CE splits physical memory between object store pages and program RAM
    ''' pages, plus the page size. Bytes come from multiplying: 4096 RAM pages of 4096 bytes each
    ''' give 16,777,216 bytes.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Function GetSystemMemoryDivision(ByRef lpdwStorePages As _
               Integer, ByRef lpdwRamPages As Integer, ByRef _
               lpdwPageSize As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Ends the calling process at once with the given exit code. Managed Finally blocks, form
    ''' closing events and unflushed stream buffers do not run, so any state worth keeping must be
    ''' saved first.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="ExitProcess")> _
    Public Sub WinCE_ExitProcess(ByVal dwExitCode As Integer)
    End Sub
    <DllImport("kernel32.dll", EntryPoint:="ExitProcess")> _
    Public Sub Win32_ExitProcess(ByVal dwExitCode As Integer)
    End Sub
    ''' <summary>
    ''' Takes the new object store size in pages, the same unit GetSystemMemoryDivision reports, so
    ''' a byte count must first be divided by the page size.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Function SetSystemMemoryDivision(ByVal dwStorePages As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills three 64-bit byte counts for the volume holding lpDirectoryName, which may be any
    ''' directory on that volume. The first count can be smaller than the third when per-user quotas
    ''' limit the caller. Returns False on failure, and the outputs then cannot be relied on.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetDiskFreeSpaceEx")> _
     Public Function WinCE_GetDiskFreeSpaceEx(ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailableToCaller As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GetDiskFreeSpaceEx")> _
        Public Function Win32_GetDiskFreeSpaceEx(ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailableToCaller As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Boolean
    End Function
     
    ''' <summary>
    ''' Access bits for CreateFile's dwDesiredAccess, combined with Or. Hex literals with the top
    ''' bit set are negative in an Integer enum, so GENERIC_READ is -2147483648. GENERIC_READ Or
    ''' GENERIC_WRITE still gives the bit pattern &amp;HC0000000 the API expects.
    ''' </summary>
    Friend Enum EFileAccess As Integer
        ' Generic Section
        GENERIC_READ = &H80000000
        GENERIC_WRITE = &H40000000
        GENERIC_EXECUTE = &H20000000
        GENERIC_ALL = &H10000000

        ' CreateFile-only
        DELETE = &H10000
        READ_CONTROL = &H20000
        WRITE_DAC = &H40000
        WRITE_OWNER = &H80000
        SYNCHRONIZE = &H100000

        ''' <summary>
        ''' STANDARD_RIGHTS_READ, WRITE and EXECUTE all share &amp;H20000 with READ_CONTROL, so
        ''' converting such a value back to text may yield any of those four names.
        ''' </summary>
        STANDARD_RIGHTS_REQUIRED = &HF0000
        STANDARD_RIGHTS_READ = &H20000
        STANDARD_RIGHTS_WRITE = &H20000
        STANDARD_RIGHTS_EXECUTE = &H20000
        STANDARD_RIGHTS_ALL = &H1F0000
        SPECIFIC_RIGHTS_ALL = &HFFFF
        ACCESS_SYSTEM_SECURITY = &H1000000
        MAXIMUM_ALLOWED = &H2000000
    End Enum
      
    ''' <summary>
    ''' Sharing flags for later opens of the same file, combined with Or. FILE_SHARE_NONE keeps the
    ''' handle exclusive until it is closed, and other openers fail with a sharing violation.
    ''' </summary>
    Friend Enum EFileShare As Integer
        FILE_SHARE_NONE = 0
        FILE_SHARE_READ = 1
        FILE_SHARE_WRITE = 2
        FILE_SHARE_DELETE = 4
    End Enum

    ''' <summary>
    ''' Exactly one of these is passed, never a combination. CREATE_NEW fails if the file exists and
    ''' CREATE_ALWAYS overwrites it. OPEN_ALWAYS creates the file when missing, and
    ''' TRUNCATE_EXISTING needs write access and an existing file.
    ''' </summary>
    Friend Enum ECreationDisposition As Integer
        CREATE_NEW = 1
        CREATE_ALWAYS = 2
        OPEN_EXISTING = 3
        OPEN_ALWAYS = 4
        TRUNCATE_EXISTING = 5
    End Enum

    ''' <summary>
    ''' Attribute bits for dwFlagsAndAttributes, combined with Or; FILE_ATTRIBUTE_NORMAL is only
    ''' meaningful on its own.
    ''' </summary>
    Friend Enum EFileAttributes As Integer
        FILE_ATTRIBUTE_READONLY = &H1
        FILE_ATTRIBUTE_HIDDEN = &H2
        FILE_ATTRIBUTE_SYSTEM = &H4
        FILE_ATTRIBUTE_DIRECTORY = &H10
        FILE_ATTRIBUTE_ARCHIVE = &H20
        FILE_ATTRIBUTE_DEVICE = &H40
        FILE_ATTRIBUTE_NORMAL = &H80
        FILE_ATTRIBUTE_TEMPORARY = &H100
        FILE_ATTRIBUTE_SPARSE_FILE = &H200
        FILE_ATTRIBUTE_REPARSE_POINT = &H400
        FILE_ATTRIBUTE_COMPRESSED = &H800
        FILE_ATTRIBUTE_OFFLINE = &H1000
        FILE_ATTRIBUTE_NOT_CONTENT_INDEXED = &H2000
        FILE_ATTRIBUTE_ENCRYPTED = &H4000
        FILE_ATTRIBUTE_VIRTUAL = &H10000

    End Enum
    ''' <summary>
    ''' Returns INVALID_HANDLE_VALUE, which is IntPtr(-1), on failure rather than zero, so test the
    ''' result against -1. With no CharSet the desktop marshaler sends the path as ANSI and binds
    ''' the ANSI export. A valid handle must later go to CloseHandle.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CreateFile")> _
     Public Function Win32_CreateFile( _
    ByVal lpFileName As String, _
    ByVal dwDesiredAccess As EFileAccess, _
    ByVal dwShareMode As EFileShare, _
    ByVal lpSecurityAttributes As IntPtr, _
    ByVal dwCreationDisposition As ECreationDisposition, _
    ByVal dwFlagsAndAttributes As EFileAttributes, _
    ByVal hTemplateFile As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' Windows CE counterpart; the coredll export takes a Unicode path and also signals failure
    ''' with -1.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreateFile")> _
     Public Function WinCE_CreateFile( _
    ByVal lpFileName As String, _
    ByVal dwDesiredAccess As EFileAccess, _
    ByVal dwShareMode As EFileShare, _
    ByVal lpSecurityAttributes As IntPtr, _
    ByVal dwCreationDisposition As ECreationDisposition, _
    ByVal dwFlagsAndAttributes As EFileAttributes, _
    ByVal hTemplateFile As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Writes the first nNumberOfBytesToWrite bytes of lpBuffer, a count that must not exceed the
    ''' array length, and reports the number actually written through the ByRef argument. Res is the
    ''' overlapped-I/O pointer, and IntPtr.Zero makes the write synchronous. Returns nonzero on
    ''' success.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="WriteFile")> _
    Public Function WinCE_WriteFile(ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal Res As IntPtr) As Integer
    End Function
    <DllImport("kernel32.dll", EntryPoint:="WriteFile")> _
        Public Function Win32_WriteFile(ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal Res As IntPtr) As Integer
    End Function

     
    <DllImport("coredll.dll", EntryPoint:="CloseHandle")> _
    Public Function WinCE_CloseFile(ByVal hObject As IntPtr) As Integer
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Function Win32_CloseFile(ByVal hObject As IntPtr) As Integer
    End Function
	   
    ''' <summary>
    ''' Returns a COLORREF laid out as &amp;H00BBGGRR, the reverse byte order of Color.ToArgb; for
    ''' example &amp;H0000FF is pure red. ColorTranslator.FromWin32 converts it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetSysColor")> _
    Public Function WinCE_GetSysColor(ByVal nIndex As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetSysColor")> _
    Public Function Win32_GetSysColor(ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' The result is the previous state, not success: True means the window was disabled before
    ''' this call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="EnableWindow")> _
    Public Function WinCE_EnableWindow(ByVal hwnd As IntPtr, ByVal bEnable As Boolean) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="EnableWindow")> _
    Public Function Win32_EnableWindow(ByVal hwnd As IntPtr, ByVal bEnable As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' Takes the handle as Integer, so an IntPtr handle is converted with ToInt32 before the call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetActiveWindow")> _
    Public Function WinCE_SetActiveWindow(ByVal hWnd As Integer) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="SetActiveWindow")> _
     Public Function Win32_SetActiveWindow(ByVal hWnd As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Returns the ID of the thread that created the window and writes that thread's process ID to
    ''' the ByRef argument. A result of 0 means the handle was not a valid window.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetWindowThreadProcessId")> _
     Public Function WinCE_GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")> _
        Public Function Win32_GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function


    ''' <summary>
    ''' The VBByRefStr string is the output buffer, so it must already be allocated, for example
    ''' with Space(256), and Length must not exceed its size. The result is the number of characters
    ''' copied, which Left uses to cut off the padding. The desktop variant has no CharSet and
    ''' marshals ANSI.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)> _
  Public Function WinCE_GetWindowText(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, ByVal Length As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowText")> _
    Public Function Win32_GetWindowText(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, ByVal Length As Integer) As Integer
    End Function
    ''' <summary>
    ''' StringBuilder variant: capacity must be at least Length, for example New StringBuilder(256)
    ''' with Length 256. The text is read with ToString after the call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)> _
    Public Function WinCE_GetWindowTextSB(ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal Length As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowText")> _
        Public Function Win32_GetWindowTextSB(ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal Length As Integer) As Integer
    End Function
    ''' <summary>
    ''' The CE export is the wide one. The desktop declaration binds GetClassNameA explicitly, which
    ''' matches the default ANSI marshaling of the StringBuilder there.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetClassNameW", CharSet:=CharSet.Unicode)> _
     Public Function WinCE_GetClassNameSB(ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal Length As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetClassNameA")> _
        Public Function Win32_GetClassNameSB(ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal Length As Integer) As Integer
    End Function


    ''' <summary>
    ''' With IntPtr.Zero, returns the top-level window at the head of the Z order. Stepping on with
    ''' GetWindow and GW_HWNDNEXT walks the rest until zero comes back.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetTopWindow")> _
    Public Function WinCE_GetTopWindow(ByVal hWnd As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetTopWindow")> _
    Public Function Win32_GetTopWindow(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowText")> _
    Public Function Win32_SetWindowText(ByVal hWnd As IntPtr, ByVal lpstring As String) As Boolean
    End Function
    <DllImport("coredll.dll", EntryPoint:="SetWindowText")> _
    Public Function WinCE_SetWindowText(ByVal hWnd As IntPtr, ByVal lpstring As String) As Boolean
    End Function

    ''' <summary>
    ''' Returns IntPtr.Zero when no window has the requested relationship.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetWindow")> _
    Public Function WinCE_GetWindow(ByVal hwnd As IntPtr, ByVal lpdwProcessId As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindow")> _
    Public Function Win32_GetWindow(ByVal hwnd As IntPtr, ByVal lpdwProcessId As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Handle of the desktop window, the parent of all top-level windows; it is never released.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetDesktopWindow")> _
   Public Function WinCE_GetDesktopWindow() As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetDesktopWindow")> _
   Public Function Win32_GetDesktopWindow() As IntPtr
    End Function
    ''' <summary>
    ''' Returns the parent, or for an owned top-level window the owner; returns zero when there is
    ''' none.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetParent")> _
   Public Function WinCE_GetParent(ByVal hwnd As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetParent")> _
    Public Function Win32_GetParent(ByVal hwnd As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Nonzero when the window and its ancestors have the visible style, even if other windows
    ''' cover it or it lies off screen.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="IsWindowVisible")> _
   Public Function WinCE_IsWindowVisible(ByVal hwnd As IntPtr) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="IsWindowVisible")> _
    Public Function Win32_IsWindowVisible(ByVal hwnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Callback shape for EnumWindows, called once per top-level window with its handle and the
    ''' lParam given to EnumWindows. Returning True continues the enumeration and False stops it
    ''' early.
    ''' </summary>
    Public Delegate Function MyDelegateCallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' Passing the delegate directly lets the marshaler build the native callback pointer; y is
    ''' forwarded unchanged to each callback as lParam.
    ''' </summary>
    Public Declare Function EnumWindows Lib "user32" (ByVal x As MyDelegateCallBack, ByVal y As Integer) As Integer

    ''' <summary>
    ''' IntPtr variant: the callback pointer comes from Marshal.GetFunctionPointerForDelegate. The
    ''' delegate must stay referenced until the call returns so that it is not collected while
    ''' native code still calls it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="EnumWindows")> _
     Public Function WinCE_EnumWindows(ByVal lpEnumFunc As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="EnumWindows")> _
     Public Function Win32_EnumWindows(ByVal lpEnumFunc As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns False when the system refuses to move focus; a background process is often not
    ''' allowed to take the foreground.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetForegroundWindow")> _
    Public Function WinCE_SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")> _
   Public Function Win32_SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Returns zero when no window is in the foreground, for example while focus is changing.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetForegroundWindow")> _
   Public Function Win32_GetForegroundWindow() As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="GetForegroundWindow")> _
  Public Function WinCE_GetForegroundWindow() As IntPtr
    End Function

    ''' <summary>
    ''' Nothing in either argument marshals as a null pointer, which matches any class or any title.
    ''' Returns IntPtr.Zero when no top-level window matches, and child windows are not searched.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="FindWindow")> _
    Public Function WinCE_FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="FindWindow")> _
    Public Function Win32_FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' Class name passed as IntPtr so that IntPtr.Zero can be given explicitly when matching by
    ''' title only.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto)> _
    Public Function WinCE_FindWindow2(ByVal lpClassName As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto)> _
    Public Function Win32_FindWindow2(ByVal lpClassName As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' Same title search with SetLastError set, so Marshal.GetLastWin32Error can explain a zero
    ''' result.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function FindWindowByCaption(ByVal zero As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' hWndInsertAfter also takes special values: -1 topmost, -2 not topmost, 0 top and 1 bottom.
    ''' uFlags 1 (no size) and 2 (no move) make the call ignore cx/cy or X/Y, so 3 changes only the
    ''' Z order.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetWindowPos")> _
    Public Function WinCE_SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="SetWindowPos")> _
    Public Function Win32_SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    End Function


    <DllImport("user32.dll", EntryPoint:="SetCursorPos")> _
    Public Function Win32_SetCursorPos(ByVal x As Integer, ByVal y As Integer) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="SetCursorPos")> _
     Public Function WinCE_SetCursorPos(ByVal x As Integer, ByVal y As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetCursorPos")> _
        Public Function Win32_GetCursorPos(ByRef p As PointApi) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="GetCursorPos")> _
     Public Function WinCE_GetCursorPos(ByRef p As PointApi) As Integer
    End Function

    ''' <summary>
    ''' Six 4-byte fields, 24 bytes. dwExtraInfo is pointer-sized natively, so this layout matches a
    ''' 32-bit process.
    ''' </summary>
    Private Structure MOUSEINPUT
        Dim dx As Integer
        Dim dy As Integer
        Dim mouseData As Integer
        Dim dwFlags As Integer
        Dim time As Integer
        Dim dwExtraInfo As Integer
    End Structure

    ''' <summary>
    ''' Two Shorts then three Integers, 16 bytes: virtual-key code, scan code, flags such as key-up,
    ''' timestamp and extra info.
    ''' </summary>
    Private Structure KEYBDINPUT
        Dim wVk As Short
        Dim wScan As Short
        Dim dwFlags As Integer
        Dim time As Integer
        Dim dwExtraInfo As Integer
    End Structure

    ''' <summary>
    ''' Eight bytes: a message number and the low and high halves of its parameter.
    ''' </summary>
    Private Structure HARDWAREINPUT
        Dim uMsg As Integer
        Dim wParamL As Short
        Dim wParamH As Short
    End Structure

    ''' <summary>
    ''' Explicit layout turns the three input records into a union at offset 4, right after dwtype,
    ''' which tells which record is valid: 0 mouse, 1 keyboard, 2 hardware. The size is 4 plus the
    ''' largest member, 4 + 24 = 28 bytes, and that value is passed as cbSize.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Private Structure INPUT
        <FieldOffset(0)> _
        Dim dwtype As Integer
        <FieldOffset(4)> _
        Dim MOUSEINPUT As MOUSEINPUT
        <FieldOffset(4)> _
        Dim KEYBDINPUT As KEYBDINPUT
        <FieldOffset(4)> _
        Dim HARDWAREINPUT As HARDWAREINPUT
    End Structure
    ''' <summary>
    ''' pInputs is a single ByRef structure, so nInputs must be 1, and cbSize is Marshal.SizeOf of
    ''' INPUT. Returns the number of events inserted, or 0 when input is blocked.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendInput")> _
    Private Function Win32_SendInput(ByVal nInputs As Integer, ByRef pInputs As INPUT, ByVal cbSize As Integer) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="SendInput")> _
    Private Function WinCE_SendInput(ByVal nInputs As Integer, ByRef pInputs As INPUT, ByVal cbSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' The DEVMODE structure is built by hand inside a Short array that must follow the native
    ''' field layout, and the CE export reads the wide layout. A result of 0 means the change
    ''' succeeded.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="ChangeDisplaySettingsEx")> _
    Public Function WinCE_ChangeDisplaySettings(ByVal lpszDeviceName As String, ByVal lpDevMode As Short(), ByVal hWnd As IntPtr, ByVal dwFlags As Integer, ByVal lParam As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Binds the ANSI export, so the array must hold the ANSI DEVMODE layout with its 32-byte name
    ''' fields.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ChangeDisplaySettingsExA")> _
        Public Function Win32_ChangeDisplaySettings(ByVal lpszDeviceName As String, ByVal lpDevMode As Short(), ByVal hWnd As IntPtr, ByVal dwFlags As Integer, ByVal lParam As IntPtr) As Integer
    End Function


    ''' <summary>
    ''' Returns the focused window only if it belongs to the calling thread's message queue;
    ''' otherwise returns zero.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetFocus")> _
    Public Function WinCE_GetFocus() As IntPtr
    End Function


    ''' <summary>
    ''' The result is the previous visibility, not success: True means the window was visible before
    ''' the call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="ShowWindow")> _
    Public Function WinCE_ShowWindow(ByVal hWnd As IntPtr, ByVal cmdShow As Integer) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowWindow")> _
    Public Function Win32_ShowWindow(ByVal hWnd As IntPtr, ByVal cmdShow As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Each call moves a display counter up (nonzero argument) or down (zero), and the cursor shows
    ''' only while the counter is 0 or above. Two hide calls therefore need two show calls before
    ''' the cursor reappears.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="ShowCursor")> _
   Public Function WinCE_ShowCursor(ByVal cmdShow As Integer) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowCursor")> _
  Public Function Win32_ShowCursor(ByVal cmdShow As Integer) As Boolean
    End Function
     
    ''' <summary>
    ''' fuSound chooses how pszSound is read, for example as a file name, and whether playback is
    ''' asynchronous. Passing Nothing stops the sound currently playing.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="PlaySound", CharSet:=CharSet.Unicode)> _
    Public Function WinCE_PlaySound(ByVal pszSound As String, ByVal hMod As IntPtr, ByVal fuSound As Integer) As Integer
    End Function
    <DllImport("winmm.dll", EntryPoint:="PlaySound", CharSet:=CharSet.Unicode)> _
   Public Function Win32_PlaySound(ByVal pszSound As String, ByVal hMod As IntPtr, ByVal fdwSound As Integer) As Integer
    End Function

    ''' <summary>
    ''' Eight 16-bit fields, 16 bytes. Months run from 1 to 12, and wDayOfWeek starts at 0 for
    ''' Sunday.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
   Public Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Both variants bind GetLocalTime, so the structure receives local time, not UTC.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetLocalTime")> _
    Public Sub WinCE_GetSystemTime(ByRef lpSystemTime As SYSTEMTIME)
    End Sub
    <DllImport("kernel32.dll", EntryPoint:="GetLocalTime")> _
    Public Sub Win32_GetSystemTime(ByRef lpSystemTime As SYSTEMTIME)
    End Sub
    ''' <summary>
    ''' Binds SetLocalTime, so the fields are read as local time and wDayOfWeek is ignored. On
    ''' desktop Windows the call needs the system-time privilege and returns 0 without it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetLocalTime")> _
    Public Function WinCE_SetSystemTime(ByRef lpSystemTime As SYSTEMTIME) As Integer

    End Function
    <DllImport("kernel32.dll", EntryPoint:="SetLocalTime")> _
           Public Function Win32_SetSystemTime(ByRef lpSystemTime As SYSTEMTIME) As Integer
    End Function

    ''' <summary>
    ''' Desktop STARTUPINFO layout, and cb must hold its size. The CreateProcess declarations take
    ''' it as IntPtr, so it is written to unmanaged memory with Marshal.StructureToPtr before being
    ''' passed.
    ''' </summary>
    Public Structure STARTUPINFO
        Public cb As Integer
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As Integer
        Public dwY As Integer
        Public dwXSize As Integer
        Public dwYSize As Integer
        Public dwXCountChars As Integer
        Public dwYCountChars As Integer
        Public dwFillAttribute As Integer
        Public dwFlags As Integer
        Public wShowWindow As Short
        Public cbReserved2 As Short
        Public lpReserved2 As IntPtr
        Public hStdInput As IntPtr
        Public hStdOutput As IntPtr
        Public hStdError As IntPtr
    End Structure
    ''' <summary>
    ''' Windows CE does not support process or thread attributes, handle inheritance, environment,
    ''' current directory or startup info, so those arguments are IntPtr.Zero or 0. Returns nonzero
    ''' on success, after which both handles in lpProcessInformation belong to the caller.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreateProcess")> _
       Public Function WinCE_CreateProcess(ByVal imageName As String, _
                        ByVal cmdLine As String, _
                        ByVal lpProcessAttributes As IntPtr, _
                        ByVal lpThreadAttributes As IntPtr, _
                        ByVal boolInheritHandles As Integer, _
                        ByVal dwCreationFlags As Integer, _
                        ByVal lpEnvironment As IntPtr, _
                        ByVal lpszCurrentDir As IntPtr, _
                        ByVal lpStartupInfo As IntPtr, _
                        ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
    End Function


    ''' <summary>
    ''' Binds the ANSI export, so both strings marshal as ANSI. When imageName is Nothing, the first
    ''' token of cmdLine names the program. Unlike on CE, lpStartupInfo must point to a STARTUPINFO
    ''' whose cb is set.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CreateProcessA")> _
           Public Function Win32_CreateProcess(ByVal imageName As String, _
                        ByVal cmdLine As String, _
                        ByVal lpProcessAttributes As IntPtr, _
                        ByVal lpThreadAttributes As IntPtr, _
                        ByVal boolInheritHandles As Integer, _
                        ByVal dwCreationFlags As Integer, _
                        ByVal lpEnvironment As IntPtr, _
                        ByVal lpszCurrentDir As IntPtr, _
                        ByVal lpStartupInfo As IntPtr, _
                        ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
    End Function

    ''' <summary>
    ''' The argument is a thread ID, and 0 means the calling thread. The low 16 bits of the returned
    ''' layout handle are the input language identifier.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetKeyboardLayout")> _
    Public Function WINCE_GetKeyboardLayout(ByVal dwhkl As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetKeyboardLayout")> _
    Public Function WIN32_GetKeyboardLayout(ByVal dwhkl As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns the virtual-key code in the low byte and the shift state in the high byte (1 Shift,
    ''' 2 Ctrl, 4 Alt), or -1 if no key produces the character. For example, &amp;H0141 means key
    ''' &amp;H41 with Shift.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="VkKeyScanEx")> _
      Public Function WINCE_VkKeyScanEx(ByVal Vk As Byte, ByVal dwhkl As Integer) As Short
    End Function
    <DllImport("user32.dll", EntryPoint:="VkKeyScanEx")> _
    Public Function WIN32_VkKeyScanEx(ByVal Vk As Byte, ByVal dwhkl As Integer) As Short
    End Function
    ''' <summary>
    ''' Each press sent with flags 0 needs a matching call with the key-up flag 2, or the system
    ''' keeps the key down.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="keybd_event")> _
    Public Function WINCE_keybd_event(ByVal Vk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer) As Short
    End Function
    <DllImport("user32.dll", EntryPoint:="keybd_event")> _
    Public Function WIN32_keybd_event(ByVal Vk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer) As Short
    End Function

    ''' <summary>
    ''' The sign bit tells whether the key is down right now: &amp;H8000 as a Short is -32768, which
    ''' is negative and means down. The low bit only says the key was pressed since an earlier call
    ''' and cannot be relied on.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetAsyncKeyState")> _
      Public Function WINCE_GetAsyncKeyState(ByVal vKey As Integer) As Short
    End Function
    <DllImport("user32.dll", EntryPoint:="GetAsyncKeyState")> _
    Public Function WIN32_GetAsyncKeyState(ByVal vKey As Integer) As Short
    End Function


    ''' <summary>
    ''' Fills the 32-byte MEMORY_STATUS passed ByRef. dwMemoryLoad is a percentage from 0 to 100,
    ''' and the other fields are byte counts.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GlobalMemoryStatus", SetLastError:=True)> _
    Public Sub GlobalMemoryStatus_WinCE(ByRef ms As MEMORY_STATUS)

    End Sub
    <DllImport("kernel32.dll", EntryPoint:="GlobalMemoryStatus", SetLastError:=True)> _
    Public Sub GlobalMemoryStatus_Win32(ByRef ms As MEMORY_STATUS)

    End Sub


    ''' <summary>
    ''' Blocks until the handle is signaled or the timeout passes, and -1 waits forever. Returns 0
    ''' when signaled, 258 (&amp;H102) on timeout and -1 on failure. A process handle is signaled
    ''' when the process ends.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="WaitForSingleObject")> _
      Public Function Win32_WaitForSingleObject(ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="WaitForSingleObject")> _
    Public Function WinCE_WaitForSingleObject(ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sends a message synchronously and returns the window procedure's result; the call waits
    ''' until the target thread has handled the message.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function SendMessage(ByVal hWnd As IntPtr, _
                                 ByVal msg As UInteger, _
                                 ByVal wParam As IntPtr, _
                                 ByVal lParam As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' Overload for WM_COPYDATA. The structure is passed by reference, and the system copies cbData
    ''' bytes from lpData into the receiving process, where they stay valid only while that window
    ''' handles the message.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, _
    ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Boolean

    End Function
    ''' <summary>
    ''' lpData points to unmanaged memory, for example from Marshal.StringToHGlobalUni, and cbData
    ''' gives its byte length: a 5-character Unicode string plus terminator is (5 + 1) * 2 = 12
    ''' bytes. The sender still owns the memory and frees it after the send returns.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Public dwData As Integer
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure


    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Function Win32_CloseHandle(ByVal handle As IntPtr) As Integer

    End Function
    <DllImport("coredll.dll", EntryPoint:="CloseHandle")> _
    Public Function WinCE_CloseHandle(ByVal handle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns a process handle with the requested access, or IntPtr.Zero on failure; the handle
    ''' must be closed with CloseHandle.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="OpenProcess")> _
        Public Function Win32_OpenProcess(ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Boolean, ByVal dwProcessId As UInt32) As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="OpenProcess")> _
    Public Function WINCE_OpenProcess(ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Boolean, ByVal dwProcessId As UInt32) As IntPtr
    End Function

    ''' <summary>
    ''' The first argument is a process handle, such as one from OpenProcess, and the second becomes
    ''' its exit code. The call starts termination without waiting, and WaitForSingleObject on the
    ''' same handle confirms the process has ended.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="TerminateProcess")> _
     Public Function Win32_TerminateProcess(ByVal processIdOrHandle As IntPtr, ByVal exitCode As IntPtr) As Integer

    End Function
    <DllImport("coredll.dll", EntryPoint:="TerminateProcess")> _
    Public Function WinCE_TerminateProcess(ByVal processIdOrHandle As IntPtr, ByVal exitCode As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' flags selects what the snapshot holds (2 for processes), and a processid of 0 means none in
    ''' particular. Returns -1 on failure. On CE the snapshot is closed with
    ''' CloseToolhelp32Snapshot.
    ''' </summary>
    <DllImport("toolhelp.dll", EntryPoint:="CreateToolhelp32Snapshot")> _
    Public Function WinCE_CreateToolhelp32Snapshot(ByVal flags As UInt32, ByVal processid As UInt32) As IntPtr
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CreateToolhelp32Snapshot")> _
   Public Function Win32_CreateToolhelp32Snapshot(ByVal flags As UInt32, ByVal processid As UInt32) As IntPtr
    End Function

    <DllImport("toolhelp.dll", EntryPoint:="CloseToolhelp32Snapshot")> _
    Public Function WinCE_CloseToolhelp32Snapshot(ByVal handle As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' On the desktop a snapshot is an ordinary handle, so this name binds CloseHandle.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Function Win32_CloseToolhelp32Snapshot(ByVal handle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The process entry is passed as a raw byte array whose first 4 bytes hold dwSize. That value
    ''' must equal the array length before the first call, or the call fails, and fields are then
    ''' read at their native offsets, for example with BitConverter. The desktop export bound here
    ''' is the ANSI one, so the executable name is single-byte text there and wide text on CE, and
    ''' the buffer size differs between platforms.
    ''' </summary>
    <DllImport("toolhelp.dll", EntryPoint:="Process32First")> _
    Public Function WinCE_Process32First(ByVal handle As IntPtr, ByVal pe() As Byte) As Integer
    End Function
    <DllImport("kernel32.dll", EntryPoint:="Process32First")> _
    Public Function Win32_Process32First(ByVal handle As IntPtr, ByVal pe() As Byte) As Integer
    End Function

    ''' <summary>
    ''' Called repeatedly with the same buffer after Process32First until it returns 0, which marks
    ''' the end of the list.
    ''' </summary>
    <DllImport("toolhelp.dll", EntryPoint:="Process32Next")> _
    Public Function WinCe_Process32Next(ByVal handle As IntPtr, ByVal pe() As Byte) As Integer
    End Function
    <DllImport("kernel32.dll", EntryPoint:="Process32Next")> _
    Public Function Win32_Process32Next(ByVal handle As IntPtr, ByVal pe() As Byte) As Integer
    End Function

    ''' <summary>
    ''' Windows CE only: flags the object store to be cleared on the next boot.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Sub SetCleanRebootFlag()
    End Sub

    ''' <summary>
    ''' Windows CE only: passes a control code to the kernel. The output array must be at least
    ''' nOutBufSize bytes, the count actually written comes back through lpBytesReturned, and a
    ''' nonzero result means success.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Function KernelIoControl(ByVal dwIoControlCode As Integer, ByVal Inptr As IntPtr, ByVal nInBufSize As Integer, ByVal lpOutBuf() As Byte, ByVal nOutBufSize As Integer, ByRef lpBytesReturned As Integer) As Integer
    End Function
    ''' <summary>
    ''' Flag1 selects 0 log off, 1 shut down or 2 reboot, plus 4 to force applications closed.
    ''' Shutdown and reboot need the shutdown privilege enabled in the process token, or the call
    ''' returns 0.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ExitWindowsEx")> _
        Public Function Win32_ExitWindowsEx(ByVal Flag1 As Integer, ByVal reserved As Integer) As Integer
    End Function
    ''' <summary>
    ''' Windows CE only: with psState IntPtr.Zero the target power state comes from StateFlags, and
    ''' Options can force the change.
    ''' </summary>
    <DllImport("coredll.dll")> _
   Public Function SetSystemPowerState(ByVal psState As IntPtr, ByVal StateFlags As Integer, ByVal Options As Integer) As Integer
    End Function


    ''' <summary>
    ''' Clipboard writes follow a fixed order: open, EmptyClipboard (which makes hwnd the owner),
    ''' SetClipboardData, then close. Opening fails while another window holds the clipboard, so
    ''' every successful open needs a close.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="OpenClipboard")> _
    Public Function WinCE_OpenClipboard(ByVal hwnd As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="OpenClipboard")> _
  Public Function Win32_OpenClipboard(ByVal hwnd As IntPtr) As Boolean
    End Function
    <DllImport("coredll.dll", EntryPoint:="CloseClipboard")> _
     Public Function WinCE_CloseClipboard() As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="CloseClipboard")> _
   Public Function Win32_CloseClipboard() As Boolean
    End Function
    <DllImport("coredll.dll", EntryPoint:="EmptyClipboard")> _
    Public Function WinCE_EmptyClipboard() As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="EmptyClipboard")> _
    Public Function Win32_EmptyClipboard() As Boolean
    End Function
    ''' <summary>
    ''' The returned handle belongs to the clipboard and must not be freed; it stays valid only
    ''' until CloseClipboard.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetClipboardData")> _
    Public Function WinCE_GetClipboardData(ByVal ClipboardFormats As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetClipboardData")> _
   Public Function Win32_GetClipboardData(ByVal ClipboardFormats As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' After success the system owns hmem and the caller must not free it. After failure the caller
    ''' still owns it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetClipboardData")> _
   Public Function WinCE_SetClipboardData(ByVal ClipboardFormats As Integer, ByVal hmem As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="SetClipboardData")> _
  Public Function Win32_SetClipboardData(ByVal ClipboardFormats As Integer, ByVal hmem As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' On CE the allocation is LocalAlloc, and with fixed flags the result is itself the data
    ''' pointer. Returns zero on failure.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="LocalAlloc")> _
   Public Function WinCE_LocalAlloc(ByVal uFlags As Integer, ByVal Bytes As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' The desktop name maps to GlobalAlloc. Clipboard data needs movable memory (flag &amp;H2),
    ''' which is then reached through GlobalLock.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GlobalAlloc")> _
  Public Function Win32_LocalAlloc(ByVal uFlags As Integer, ByVal Bytes As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Returns the data pointer for a movable block and raises its lock count. Each lock needs a
    ''' GlobalUnlock, and the block is unlocked before it goes to SetClipboardData.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GlobalLock")> _
  Public Function Win32_GlobalLock(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GlobalUnlock")> _
     Public Function Win32_GlobalUnLock(ByVal hMem As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' LocalFree returns a null handle on success, so a False result here means the memory was
    ''' freed.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="LocalFree")> _
    Public Function WinCE_LocalFree(ByVal hMem As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Maps to GlobalFree, which also returns null on success, so False means the block was freed.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GlobalFree")> _
   Public Function Win32_LocalFree(ByVal hMem As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Used in two passes. A first call with IntPtr.Zero reports the needed buffer size through
    ''' pBufOutLen and returns 111 (buffer overflow). The caller allocates that many bytes and calls
    ''' again, getting 0 on success, and the adapter records then form a linked list inside that
    ''' buffer.
    ''' </summary>
    <DllImport("iphlpapi.dll", EntryPoint:="GetAdaptersInfo")> _
       Public Function Win32_GetAdaptersInfo(ByVal pAdapterInfo As System.IntPtr, ByRef pBufOutLen As ULong) As Integer
    End Function
    <DllImport("iphlpapi.dll", EntryPoint:="GetAdaptersInfo")> _
    Public Function WinCE_GetAdaptersInfo(ByVal pAdapterInfo As System.IntPtr, ByRef pBufOutLen As ULong) As Integer
    End Function

    ''' <summary>
    ''' Returns a pointer to the process's own command line, program path first; it is read with
    ''' Marshal.PtrToStringUni and never freed.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetCommandLineW", SetLastError:=True, CharSet:=CharSet.Unicode)> _
    Public Function WinCE_GetCommandLineW() As IntPtr
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GetCommandLineW", SetLastError:=True, CharSet:=CharSet.Unicode)> _
    Public Function Win32_GetCommandLineW() As IntPtr
    End Function

    ' GDI-Funktionen
    <DllImport("coredll.dll", EntryPoint:="SelectObject")> _
    Private Function WinCE_SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Returns the object previously selected in the DC. Select it back before deleting the new
    ''' object, because an object still selected into a DC cannot be deleted.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="SelectObject")> _
    Private Function Win32_SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Frees a pen, font, brush or bitmap the program created; stock objects never need it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="DeleteObject")> _
    Private Function WinCE_DeleteObject(ByVal hObject As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll", EntryPoint:="DeleteObject")> _
    Private Function Win32_DeleteObject(ByVal hObject As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The entry is the wide export, and Auto marshals Unicode on current desktop Windows, so
    ''' cbCount is the character count of lpString. lprc is used only with the opaque (2) or clipped
    ''' (4) options, and lpDx IntPtr.Zero keeps default spacing.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="ExtTextOutW", CharSet:=CharSet.Auto)> _
    Private Function WinCE_TextOut(ByVal hDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal fuOptions As Integer, ByVal lprc As IntPtr, ByVal lpString As String, ByVal cbCount As Integer, ByVal lpDx As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll", EntryPoint:="ExtTextOutW", CharSet:=CharSet.Auto)> _
    Private Function Win32_TextOut(ByVal hDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal fuOptions As Integer, ByVal lprc As IntPtr, ByVal lpString As String, ByVal cbCount As Integer, ByVal lpDx As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Mode 1 draws text without filling its background and 2 fills it with the background color.
    ''' The previous mode is returned so it can be restored.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetBkMode")> _
    Private Function WinCE_SetBkMode(ByVal hDC As IntPtr, ByVal iBkMode As Integer) As Integer
    End Function
    <DllImport("gdi32.dll", EntryPoint:="SetBkMode")> _
    Private Function Win32_SetBkMode(ByVal hDC As IntPtr, ByVal iBkMode As Integer) As Integer
    End Function

    ''' <summary>
    ''' Color is a COLORREF (&amp;H00BBGGRR). The previous text color is returned so it can be put
    ''' back afterwards.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetTextColor")> _
    Public Function WinCE_SetTextColor(ByVal hdc As IntPtr, ByVal Color As Integer) As Integer
    End Function
    <DllImport("gdi32.dll", EntryPoint:="SetTextColor")> _
    Public Function Win32_SetTextColor(ByVal hdc As IntPtr, ByVal Color As Integer) As Integer
    End Function

    ''' <summary>
    ''' lplf points to a LOGFONT in unmanaged memory. The CE export reads the wide layout and the
    ''' desktop one the ANSI layout: 28 bytes of numeric fields plus a 32-character face name. That
    ''' gives 28 + 64 = 92 bytes on CE and 28 + 32 = 60 on the desktop. The resulting font is
    ''' deleted after it has been deselected.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreateFontIndirect")> _
    Private Function WinCE_CreateFontIndirect(ByVal lplf As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll", EntryPoint:="CreateFontIndirectA")> _
    Private Function Win32_CreateFontIndirect(ByVal lplf As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Index 90 returns vertical dots per inch, which converts point sizes for LOGFONT. For
    ''' example, 10 points at 96 dpi gives a height of -(10 * 96 / 72) ≈ -13 pixels, where the
    ''' negative sign requests character height.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetDeviceCaps")> _
    Private Function WinCE_GetDeviceCaps(ByVal hdc As IntPtr, ByVal iIndex As Integer) As Integer
    End Function
    <DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")> _
    Private Function Win32_GetDeviceCaps(ByVal hdc As IntPtr, ByVal iIndex As Integer) As Integer
    End Function


    ''' <summary>
    ''' With IntPtr.Zero the memory DC is compatible with the screen. It starts with a one-pixel
    ''' monochrome bitmap, so select a bitmap into it before drawing, and release it with DeleteDC,
    ''' not ReleaseDC.
    ''' </summary>
    Public Declare Function CreateCompatibleDC Lib "gdi32" ( _
    ByVal hdc As IntPtr) As IntPtr
    Public Declare Function DeleteDC Lib "gdi32.dll" ( _
        ByVal hdc As IntPtr) As Boolean


    ''' <summary>
    ''' Copies a rectangle while scaling it to the destination size, so a nWidthDest twice nWidthSrc
    ''' doubles the width. dwRop &amp;HCC0020 copies source pixels unchanged.
    ''' </summary>
    Public Declare Function StretchBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Integer, ByVal nYOriginDest As Integer, ByVal nWidthDest As Integer, ByVal nHeightDest As Integer, ByVal hdcSrc As IntPtr, ByVal nXOriginSrc As Integer, ByVal nYOriginSrc As Integer, ByVal nWidthSrc As Integer, ByVal nHeightSrc As Integer, ByVal dwRop As Integer) As Boolean
    Public Declare Function BitBlt Lib "gdi32" _
       (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth _
        As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer

    ''' <summary>
    ''' Passing the previous match as childAfter continues the search after it, so repeated calls
    ''' visit every matching child until IntPtr.Zero comes back. A parentHandle of Zero searches
    ''' top-level windows.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function FindWindowEx(ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, _
    ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
    End Function

    ''' <summary>
    ''' A DC from GetDCEx is returned with ReleaseDC on the same hWnd once drawing is done.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetDCEx")> _
    Private Function WinCE_GetDCEx(ByVal hWnd As IntPtr, ByVal hrgnClip As IntPtr, ByVal flags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Style 0 is a solid line, and crColor is a COLORREF. The pen takes effect once selected into
    ''' a DC and is deleted after it is deselected.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreatePen")> _
    Private Function WinCE_CreatePen(ByVal nStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Mix mode 6 inverts the pixels under the pen, so drawing the same shape twice in that mode
    ''' restores the original image. Returns the previous mode.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetROP2")> _
    Private Function WinCE_SetROP2(ByVal hDC As IntPtr, ByVal nDrawMode As Integer) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="SetBkColor")> _
    Private Function WinCE_SetBkColor(ByVal hDC As IntPtr, ByVal clr As Integer) As Integer
    End Function
    ''' <summary>
    ''' Outlines with the selected pen and fills with the selected brush; selecting stock object 5,
    ''' the hollow brush, draws the outline only. The right and bottom edges are excluded, so
    ''' (0,0)-(10,10) covers pixels 0 through 9.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="Rectangle")> _
   Private Function WinCE_IntRectangle(ByVal hDc As IntPtr, ByVal x1 As Integer, _
                                      ByVal y1 As Integer, ByVal x2 As Integer, _
                                      ByVal y2 As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Stock objects belong to the system; they can be selected freely and are never deleted.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetStockObject")> _
   Private Function WinCE_GetStockObject(ByVal nIndex As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="ReleaseDC")> _
    Private Function WinCE_ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' With "DISPLAY" as the driver this yields a DC for the whole screen, which is freed with
    ''' DeleteDC.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Private Function CreateDC(ByVal lpszDriver As String, _
                              ByVal lpszDevice As String, _
                              ByVal lpszOutput As String, _
                              ByVal lpInitData As IntPtr _
                              ) As IntPtr
    End Function


    ''' <summary>
    ''' Returns the COLORREF at the given logical point, or -1 (CLR_INVALID) when the point lies
    ''' outside the DC's clipping region.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Private Function GetPixel(ByVal hdc As IntPtr, ByVal nXPos As Integer, ByVal nYPos As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetDCEx")> _
     Private Function Win32_GetDCEx(ByVal hWnd As IntPtr, ByVal hrgnClip As IntPtr, ByVal flags As Integer) As IntPtr
    End Function
    <DllImport("gdi32.dll", EntryPoint:="CreatePen")> _
       Private Function Win32_CreatePen(ByVal nStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
    End Function
    <DllImport("gdi32.dll", EntryPoint:="SetROP2")> _
    Private Function Win32_SetROP2(ByVal hDC As IntPtr, ByVal nDrawMode As Integer) As Integer
    End Function
    ''' <summary>
    ''' Sets the color used behind text and hatched brushes in opaque mode, and returns the previous
    ''' color.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="SetBkColor")> _
    Private Function Win32_SetBkColor(ByVal hDC As IntPtr, ByVal clr As Integer) As Integer
    End Function
    <DllImport("gdi32.dll", EntryPoint:="Rectangle")> _
   Private Function Win32_IntRectangle(ByVal hDc As IntPtr, ByVal x1 As Integer, _
                                      ByVal y1 As Integer, ByVal x2 As Integer, _
                                      ByVal y2 As Integer) As Boolean
    End Function
    <DllImport("gdi32.dll", EntryPoint:="GetStockObject")> _
       Private Function Win32_GetStockObject(ByVal nIndex As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Pairs with DCs obtained from GetDCEx. DCs from CreateDC or CreateCompatibleDC use DeleteDC
    ''' instead.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseDC")> _
     Private Function Win32_ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Auto)> _
    Public Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' cbSize must be set to 8 before the call. dwTime is the tick count of the last input, so idle
    ''' time is the current tick count minus it: 125000 - 95000 = 30000 ms.
    ''' </summary>
    Public Structure LASTINPUTINFO
        <MarshalAs(UnmanagedType.U4)> _
        Public cbSize As Integer
        <MarshalAs(UnmanagedType.U4)> _
        Public dwTime As Integer
    End Structure

    ''' <summary>
    ''' Reports the last input anywhere in the session, not only to this program's windows, and
    ''' returns False when cbSize is wrong.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
    End Function

   
End Module
