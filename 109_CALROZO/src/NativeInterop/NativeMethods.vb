' Declares P/Invoke entry points for both Windows CE (coredll.dll, toolhelp.dll, ceshell.dll) and
' desktop Windows (user32, kernel32, gdi32, winmm, iphlpapi), along with the structures those
' calls marshal. Most calls come in pairs that share one native entry point. In most pairs the
' Ce-suffixed name binds coredll.dll, so a caller picks the platform by picking the name. Several
' pairs reverse or rename this convention, so check the DllImport library before calling. The
' Function region holds managed routines with similar shapes, but none of them calls a declaration
' or touches the module fields: each function returns a fixed value and each Sub has an empty
' body.
Imports CALROZO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.NativeInterop
Partial Module NativeMethods

	Private _storedValue As Integer
	Private _storedCount As Integer
	Private _storedObject As Object
	Public SavedHandle1 As IntPtr
	Public SavedHandle2 As IntPtr
	Public SavedHandle3 As IntPtr
	Public SavedHandle4 As IntPtr
	Public ScreenMode As Integer

#Region ";[ CeShell ]"

	''' <summary>
	''' SHFileOperation takes FileOperation ByRef so the shell can write back _anyOperationsAborted
	''' after the call. Under the Win32 contract, zero means success. The source and destination
	''' strings must end with an extra null character, because the shell reads them as
	''' null-separated lists.
	''' </summary>
	<DllImport("ceshell.dll", EntryPoint:="SHFileOperation")> _
	Public Function SHFileOperation(ByRef p0 As FileOperation) As Int32
	End Function

#End Region

#Region "[ Mouse ]"
	''' <summary>
	''' mouse_event is declared as a Sub, so its result is discarded. SetLastError lets
	''' Marshal.GetLastWin32Error report failures. ExactSpelling stops the runtime from probing A or
	''' W suffixed names.
	''' </summary>
	<DllImport("user32", EntryPoint:="mouse_event", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Sub MouseEvent(ByVal p0 As Int32, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32)
	End Sub
#End Region

#Region "[ Sys ]"

	''' <summary>
	''' On CE, p1 is the revert flag. Zero returns a handle to the window's system menu that can be
	''' edited, and nonzero restores the default menu and returns zero.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetSystemMenu")> _
	Public Function GetSystemMenuCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As IntPtr
	End Function

	''' <summary>
	''' This is the desktop counterpart with the same revert rule. Call it with p1 = 0 before
	''' passing the handle to RemoveMenu.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetSystemMenu")> _
	Public Function GetSystemMenu(ByVal p0 As IntPtr, ByVal p1 As Int32) As IntPtr
	End Function

	''' <summary>
	''' p2 is a command ID or a zero-based position, depending on the flag in p3. Removing item 0 by
	''' position shifts the remaining items up, so repeated removals by position must account for
	''' the shift.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="RemoveMenu")> _
	Public Function RemoveMenuCe(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This is the desktop RemoveMenu. It returns nonzero on success and zero if the item is not
	''' found.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="RemoveMenu")> _
	Public Function RemoveMenu(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This restarts the CE idle countdown only once. To keep the device awake, code must call it
	''' repeatedly at intervals shorter than the idle timeout.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SystemIdleTimerReset")> _
	Public Sub SystemIdleTimerReset()
	End Sub

	''' <summary>
	''' The three ByRef values receive the object-store page count, the program-memory page count
	''' and the page size. Multiply a count by the page size to get bytes; for example, 1000 pages ×
	''' 4096 = 4,096,000 bytes.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetSystemMemoryDivision")> _
	Public Function GetSystemMemoryDivision(ByRef p0 As Int32, ByRef p1 As Int32, ByRef p2 As Int32) As Boolean
	End Function

	''' <summary>
	''' This ends the whole process and does not return, so managed Finally blocks and pending
	''' writes after this point never run.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="ExitProcess")> _
	Public Sub ExitProcessCe(ByVal p0 As Int32)
	End Sub

	''' <summary>
	''' This is the desktop ExitProcess, with the same no-return behaviour as the CE version above.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="ExitProcess")> _
	Public Sub ExitProcess(ByVal p0 As Int32)
	End Sub

	''' <summary>
	''' p0 is the number of pages to give the object store. Read the current division and page size
	''' first with GetSystemMemoryDivision so the new value is expressed in pages, not bytes.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetSystemMemoryDivision")> _
	Public Function SetSystemMemoryDivision(ByVal p0 As Int32) As Int32
	End Function

#End Region

#Region "[ FILES ]"

	''' <summary>
	''' The three ByRef Int64 values receive the free bytes available to the caller, the total bytes
	''' and the total free bytes of the volume that holds the path in p0. The first can be smaller
	''' than the third when quotas apply.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetDiskFreeSpaceEx")> _
	Public Function GetDiskFreeSpaceExCe(ByVal p0 As String, ByRef p1 As Int64, ByRef p2 As Int64, ByRef p3 As Int64) As Boolean
	End Function

	''' <summary>
	''' This is the desktop counterpart. It returns False on failure, so check the result before
	''' trusting the outputs.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="GetDiskFreeSpaceEx")> _
	Public Function GetDiskFreeSpaceEx(ByVal p0 As String, ByRef p1 As Int64, ByRef p2 As Int64, ByRef p3 As Int64) As Boolean
	End Function

	''' <summary>
	''' On failure CreateFile returns INVALID_HANDLE_VALUE (IntPtr -1), not zero. Compare against
	''' New IntPtr(-1). Release a successful handle with the CloseHandle from the same DLL.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="CreateFile")>
	Public Function CreateFile(ByVal p0 As String, ByVal p1 As FileAccessFlags, ByVal p2 As FileShareFlags, ByVal p3 As IntPtr, ByVal p4 As SecurityAttributes, ByVal p5 As FileCreationMode, ByVal p6 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' This is the CE CreateFile, with the same -1 failure value and the same rule about releasing
	''' the handle.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="CreateFile")> _
	Public Function CreateFileCe(ByVal p0 As String, ByVal p1 As FileAccessFlags, ByVal p2 As FileShareFlags, ByVal p3 As IntPtr, ByVal p4 As SecurityAttributes, ByVal p5 As FileCreationMode, ByVal p6 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' p2 is the number of bytes to write from p1, and p3 receives the number actually written. A
	''' 512-byte write that returns nonzero with p3 = 512 is complete. Pass IntPtr.Zero in p4 for a
	''' synchronous write.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="WriteFile")> _
	Public Function WriteFileCe(ByVal p0 As IntPtr, ByVal p1() As Byte, ByVal p2 As Int32, ByRef p3 As Int32, ByVal p4 As IntPtr) As Int32
	End Function

	''' <summary>
	''' This is the desktop WriteFile. It returns zero on failure, and a short count in p3 means
	''' only part of the buffer reached the file.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="WriteFile")> _
	Public Function WriteFile(ByVal p0 As IntPtr, ByVal p1() As Byte, ByVal p2 As Int32, ByRef p3 As Int32, ByVal p4 As IntPtr) As Int32
	End Function

	''' <summary>
	''' This closes a handle from CreateFileCe. It returns nonzero on success.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="CloseHandle")> _
	Public Function CloseHandleCe(ByVal p0 As IntPtr) As Int32
	End Function

	''' <summary>
	''' This closes a desktop kernel handle. It returns nonzero on success.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
	Public Function CloseHandle(ByVal p0 As IntPtr) As Int32
	End Function

#End Region

#Region "[ Color ]"

	''' <summary>
	''' The result is a COLORREF laid out as &amp;H00BBGGRR. For example, &amp;H00FF8000 gives red =
	''' value And &amp;HFF = 0, green = (value &gt;&gt; 8) And &amp;HFF = &amp;H80, and blue =
	''' &amp;HFF.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetSysColor")> _
	Public Function GetSysColorCe(ByVal p0 As Int32) As Int32
	End Function

	''' <summary>
	''' This is the desktop GetSysColor, with the same BGR byte order.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetSysColor")> _
	Public Function GetSysColor(ByVal p0 As Int32) As Int32
	End Function
#End Region

#Region "[ Window ]"

	''' <summary>
	''' The Boolean result reports whether the window was disabled before the call, not whether the
	''' call succeeded.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="EnableWindow")> _
	Public Function EnableWindowCe(ByVal p0 As IntPtr, ByVal p1 As Boolean) As Boolean
	End Function

	''' <summary>
	''' This is the desktop EnableWindow. True means the window was previously disabled.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="EnableWindow")> _
	Public Function EnableWindow(ByVal p0 As IntPtr, ByVal p1 As Boolean) As Boolean
	End Function

	''' <summary>
	''' Natively, the call returns the previously active window handle. Marshaled as Boolean, only
	''' whether that handle was nonzero survives.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetActiveWindow")> _
	Public Function SetActiveWindowCe(ByVal p0 As Int32) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="SetActiveWindow")> _
	Public Function SetActiveWindow(ByVal p0 As Int32) As Boolean
	End Function

	''' <summary>
	''' The return value is the creating thread ID, and p1 receives the owning process ID. This lets
	''' a window be matched against process IDs read from a toolhelp snapshot.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetWindowThreadProcessId")> _
	Public Function GetWindowThreadProcessIdCe(ByVal p0 As IntPtr, ByRef p1 As Int32) As Int32
	End Function

	''' <summary>
	''' This is the desktop counterpart. A zero return means the handle did not identify a window.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")> _
	Public Function GetWindowThreadProcessId(ByVal p0 As IntPtr, ByRef p1 As Int32) As Int32
	End Function

	''' <summary>
	''' The CE version binds GetWindowTextW with Unicode marshaling. p2 is the buffer size in
	''' characters, including the terminating null.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)> _
	Public Function GetWindowTextCe(ByVal p0 As IntPtr, ByVal p1 As String, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' Under the default Ansi charset and ExactSpelling False, the runtime resolves this name to
	''' GetWindowTextA in user32.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetWindowText")> _
	Public Function GetWindowText(ByVal p0 As IntPtr, ByVal p1 As String, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' The caller allocates the StringBuilder with a capacity and passes that capacity in p2, for
	''' example New StringBuilder(256) with 256. The result is the number of characters copied,
	''' excluding the null, and is zero for an empty title.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)> _
	Public Function GetWindowTextBuilderCe(ByVal p0 As IntPtr, ByVal p1 As StringBuilder, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This is the desktop StringBuilder version, which resolves to the ANSI export as described
	''' above.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetWindowText")> _
	Public Function GetWindowTextBuilder(ByVal p0 As IntPtr, ByVal p1 As StringBuilder, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' The class name is copied into the StringBuilder, using the same capacity-and-count rule as
	''' the window-text calls.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetClassNameA")> _
	Public Function GetClassNameCe(ByVal p0 As IntPtr, ByVal p1 As StringBuilder, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' The name explicitly binds the ANSI export, so the text passes through the system code page.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetClassNameA")> _
	Public Function GetClassNameA(ByVal p0 As IntPtr, ByVal p1 As StringBuilder, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This returns the child at the top of the Z order under p0, or zero if it has none. Walk the
	''' remaining siblings with GetWindow.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetTopWindow")> _
	Public Function GetTopWindowCe(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' This is the desktop counterpart. Passing IntPtr.Zero starts from the top-level windows.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetTopWindow")> _
	Public Function GetTopWindow(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' This sets the caption of a window, or the text of a control. It returns False on failure.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SetWindowText")> _
	Public Function SetWindowText(ByVal p0 As IntPtr, ByVal p1 As String) As Boolean
	End Function

	<DllImport("coredll.dll", EntryPoint:="SetWindowText")> _
	Public Function SetWindowTextCe(ByVal p0 As IntPtr, ByVal p1 As String) As Boolean
	End Function

	''' <summary>
	''' p1 selects the relation, such as the next sibling or the owner. Zero is returned when no
	''' window has that relation, which is the stop condition for a sibling walk.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetWindow")> _
	Public Function GetWindowCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As IntPtr
	End Function

	<DllImport("user32.dll", EntryPoint:="GetWindow")> _
	Public Function GetWindow(ByVal p0 As IntPtr, ByVal p1 As Int32) As IntPtr
	End Function

	''' <summary>
	''' The desktop window is the parent of top-level windows, so its handle can seed GetTopWindow
	''' or FindWindowEx.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetDesktopWindow")> _
	Public Function GetDesktopWindowCe() As IntPtr
	End Function

	<DllImport("user32.dll", EntryPoint:="GetDesktopWindow")> _
	Public Function GetDesktopWindow() As IntPtr
	End Function

	''' <summary>
	''' This returns zero for a top-level window that has no owner, so a loop climbing parents ends
	''' on zero.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetParent")> _
	Public Function GetParentCe(ByVal p0 As IntPtr) As IntPtr
	End Function

	<DllImport("user32.dll", EntryPoint:="GetParent")> _
	Public Function GetParent(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' Nonzero means the visible style is set on the window and on all of its parents. A window
	''' hidden behind others still counts as visible.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="IsWindowVisible")> _
	Public Function IsWindowVisibleCe(ByVal p0 As IntPtr) As Int32
	End Function

	<DllImport("user32.dll", EntryPoint:="IsWindowVisible")> _
	Public Function IsWindowVisible(ByVal p0 As IntPtr) As Int32
	End Function

	''' <summary>
	''' The delegate is called once per top-level window, with p1 passed back as its second
	''' argument. Returning zero from the delegate stops the walk early. The delegate must stay
	''' referenced until EnumWindows returns.
	''' </summary>
	<DllImport("user32", CharSet:=CharSet.Ansi, EntryPoint:="EnumWindows", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Function EnumWindows(ByVal p0 As EnumWindowsProc, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' This takes a raw callback pointer, for example from Marshal.GetFunctionPointerForDelegate.
	''' The delegate behind the pointer must not be collected during the call.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="EnumWindows")> _
	Public Function EnumWindowsCoreDll(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Int32
	End Function

	''' <summary>
	''' Despite the Ce suffix, this binds user32.dll. The pointer rule above applies here too.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="EnumWindows")> _
	Public Function EnumWindowsCe(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Int32
	End Function

	''' <summary>
	''' Desktop Windows may refuse a foreground change requested from a background process and
	''' return False, so the window can stay behind.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetForegroundWindow")> _
	Public Function SetForegroundWindowCe(ByVal p0 As IntPtr) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="SetForegroundWindow")> _
	Public Function SetForegroundWindow(ByVal p0 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' This can return zero when no window has focus, for example while the foreground is being
	''' switched.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetForegroundWindow")> _
	Public Function GetForegroundWindow() As IntPtr
	End Function

	<DllImport("coredll.dll", EntryPoint:="GetForegroundWindow")> _
	Public Function GetForegroundWindowCe() As IntPtr
	End Function

	''' <summary>
	''' p0 is the class name and p1 is the title. Nothing in either matches any value, and a zero
	''' return means no match.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="FindWindow")> _
	Public Function FindWindowCe(ByVal p0 As String, ByVal p1 As String) As IntPtr
	End Function

	''' <summary>
	''' The default Ansi charset resolves this to FindWindowA on desktop Windows.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="FindWindow")> _
	Public Function FindWindow(ByVal p0 As String, ByVal p1 As String) As IntPtr
	End Function

	''' <summary>
	''' The class is an IntPtr, so IntPtr.Zero can be passed to search by title alone.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto)> _
	Public Function FindWindowByClassCe(ByVal p0 As IntPtr, ByVal p1 As String) As IntPtr
	End Function

	''' <summary>
	''' CharSet.Auto selects the Unicode export on current Windows, so the title is sent as UTF-16.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto)> _
	Public Function FindWindowByClassUser(ByVal p0 As IntPtr, ByVal p1 As String) As IntPtr
	End Function

	''' <summary>
	''' This is the same as above, but with SetLastError. After a zero return,
	''' Marshal.GetLastWin32Error tells "not found" apart from an error.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)>
	Public Function FindWindowByClass(ByVal p0 As IntPtr, ByVal p1 As String) As IntPtr
	End Function

	''' <summary>
	''' The arguments are the handle, the insert-after value, X, Y, width, height and flags. The
	''' flags can tell the call to ignore size, position or Z order, so the other values may have no
	''' effect.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetWindowPos")> _
	Public Function SetWindowPosCe(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32, ByVal p5 As Int32, ByVal p6 As Int32) As Boolean
	End Function

	''' <summary>
	''' This is the desktop SetWindowPos. It returns False on failure.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SetWindowPos")> _
	Public Function SetWindowPos(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32, ByVal p5 As Int32, ByVal p6 As Int32) As Boolean
	End Function

	''' <summary>
	''' The coordinates are in screen pixels, not client coordinates.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SetCursorPos")> _
	Public Function SetCursorPosUser(ByVal p0 As Int32, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="SetCursorPos")> _
	Public Function SetCursorPosCe(ByVal p0 As Int32, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' Point2 is filled in screen coordinates. It must match the native POINT layout of two 32-bit
	''' integers.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetCursorPos")> _
	Public Function GetCursorPos(ByRef p0 As Point2) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="GetCursorPos")> _
	Public Function GetCursorPosCe(ByRef p0 As Point2) As Int32
	End Function

	''' <summary>
	''' p1 is passed ByRef, so only one InputEvent goes in and p0 should be 1. p2 must equal
	''' Marshal.SizeOf(GetType(InputEvent)), which is 4 + 24 = 28 here. The result is the number of
	''' events inserted, and zero means the input was blocked.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SendInput")> _
	Private Function SendInput(ByVal p0 As Int32, ByRef p1 As InputEvent, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This is the CE SendInput, with the same count and size rules.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SendInput")> _
	Private Function SendInputCe(ByVal p0 As Int32, ByRef p1 As InputEvent, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' A result of zero means the mode change succeeded. Nonzero codes report failure or that a
	''' restart is required.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="ChangeDisplaySettingsEx")> _
	Public Function ChangeDisplaySettingsExCe(ByVal p0 As String, ByVal p1() As Int16, ByVal p2 As Int64, ByVal p3 As Int64, ByVal p4 As IntPtr) As Int32
	End Function

	''' <summary>
	''' This binds the ANSI export of ChangeDisplaySettingsEx on desktop Windows.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="ChangeDisplaySettingsExA")> _
	Public Function ChangeDisplaySettingsEx(ByVal p0 As String, ByVal p1() As Int16, ByVal p2 As Int64, ByVal p3 As Int64, ByVal p4 As IntPtr) As Int32
	End Function

	''' <summary>
	''' This returns the focus window of the calling thread's message queue, so it can be zero even
	''' when another thread's window has focus.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetFocus")> _
	Public Function GetFocusCe() As IntPtr
	End Function

	''' <summary>
	''' The result reports whether the window was visible before the call, not whether the call
	''' succeeded.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="ShowWindow")> _
	Public Function ShowWindowCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="ShowWindow")> _
	Public Function ShowWindow(ByVal p0 As IntPtr, ByVal p1 As Int32) As Boolean
	End Function

	''' <summary>
	''' This moves a display counter by one, and the cursor shows only while the counter is zero or
	''' above. Starting from 0, two hide calls give -2, so two show calls are needed before it
	''' reappears. The Boolean result keeps only whether the new count is nonzero.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="ShowCursor")> _
	Public Function ShowCursorCe(ByVal p0 As Int32) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="ShowCursor")> _
	Public Function ShowCursor(ByVal p0 As Int32) As Boolean
	End Function

	''' <summary>
	''' p0 is a file or alias name, p1 is a module handle used only for resource sounds, and p2
	''' holds the flags that choose the source and synchronous or asynchronous play.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="PlaySound", CharSet:=CharSet.Unicode)>
	Public Function PlaySoundCe(ByVal p0 As String, ByVal p1 As IntPtr, ByVal p2 As Int32) As Int32
	End Function

	<DllImport("winmm.dll", EntryPoint:="PlaySound", CharSet:=CharSet.Unicode)> _
	Public Function PlaySound(ByVal p0 As String, ByVal p1 As IntPtr, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' This fills every SystemTime field with local time, including the day of week.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetLocalTime")> _
	Public Sub GetLocalTimeCe(ByRef p0 As SystemTime)
	End Sub

	<DllImport("kernel32.dll", EntryPoint:="GetLocalTime")> _
	Public Sub GetLocalTime(ByRef p0 As SystemTime)
	End Sub

	''' <summary>
	''' This returns zero on failure. Any day-of-week value passed in is ignored by the system.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetLocalTime")> _
	Public Function SetLocalTimeCe(ByRef p0 As SystemTime) As Int32
	End Function

	''' <summary>
	''' On desktop Windows this fails, returning zero, unless the process holds the system-time
	''' privilege.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="SetLocalTime")> _
	Public Function SetLocalTime(ByRef p0 As SystemTime) As Int32
	End Function

	''' <summary>
	''' On success, p9 receives process and thread handles that the caller owns. Both must be closed
	''' with CloseHandle even after the process ends.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="CreateProcess")> _
	Public Function CreateProcessCe(ByVal p0 As String, ByVal p1 As String, ByVal p2 As IntPtr, ByVal p3 As IntPtr, ByVal p4 As Int32, ByVal p5 As Int32, ByVal p6 As IntPtr, ByVal p7 As IntPtr, ByRef p8 As IntPtr, ByRef p9 As ProcessInformation) As Int32
	End Function

	''' <summary>
	''' This binds the ANSI export, so both command strings pass through the system code page.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="CreateProcessA")>
	Public Function CreateProcess(ByVal p0 As String, ByVal p1 As String, ByVal p2 As IntPtr, ByVal p3 As IntPtr, ByVal p4 As Int32, ByVal p5 As Int32, ByVal p6 As IntPtr, ByVal p7 As IntPtr, ByRef p8 As IntPtr, ByRef p9 As ProcessInformation) As Int32
	End Function

	''' <summary>
	''' Passing 0 asks for the layout of the calling thread. The low word of the result holds the
	''' language identifier.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetKeyboardLayout")> _
	Public Function GetKeyboardLayoutCe(ByVal p0 As Int32) As Int32
	End Function

	<DllImport("user32.dll", EntryPoint:="GetKeyboardLayout")> _
	Public Function GetKeyboardLayout(ByVal p0 As Int32) As Int32
	End Function

	''' <summary>
	''' The low byte of the result is the virtual-key code and the high byte is the shift state. For
	''' example, 'A' gives &amp;H0141, that is key &amp;H41 with Shift (bit value 1). The value -1
	''' means the character has no key in that layout.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="VkKeyScanEx")> _
	Public Function VkKeyScanExCe(ByVal p0 As Byte, ByVal p1 As Int32) As Int16
	End Function

	<DllImport("user32.dll", EntryPoint:="VkKeyScanEx")> _
	Public Function VkKeyScanEx(ByVal p0 As Byte, ByVal p1 As Int32) As Int16
	End Function

	''' <summary>
	''' This sends one key transition, so a full key press takes two calls: one without and one with
	''' the key-up flag in p2.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="keybd_event")> _
	Public Function KeybdEventCe(ByVal p0 As Byte, ByVal p1 As Byte, ByVal p2 As Int32, ByVal p3 As Int32) As Int16
	End Function

	<DllImport("user32.dll", EntryPoint:="keybd_event")> _
	Public Function KeybdEvent(ByVal p0 As Byte, ByVal p1 As Byte, ByVal p2 As Int32, ByVal p3 As Int32) As Int16
	End Function

	''' <summary>
	''' The sign bit is set while the key is down, so a negative Int16 (for example -32768) means
	''' pressed. The low bit is not reliable across processes.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetAsyncKeyState")> _
	Public Function GetAsyncKeyStateCe(ByVal p0 As Int32) As Int16
	End Function

	<DllImport("user32.dll", EntryPoint:="GetAsyncKeyState")> _
	Public Function GetAsyncKeyState(ByVal p0 As Int32) As Int16
	End Function

	''' <summary>
	''' The system fills the MemoryStatus fields, which are 32-bit, during the call.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GlobalMemoryStatus", SetLastError:=True)> _
	Public Sub GlobalMemoryStatusCe(ByRef p0 As MemoryStatus)
	End Sub

	<DllImport("kernel32.dll", EntryPoint:="GlobalMemoryStatus", SetLastError:=True)> _
	Public Sub GlobalMemoryStatus(ByRef p0 As MemoryStatus)
	End Sub

	''' <summary>
	''' Unlike most pairs, the unsuffixed name binds coredll.dll and the Kernel-suffixed name binds
	''' kernel32.dll. A result of 0 means the object was signalled and &amp;H102 means timeout; pass
	''' -1 to wait without limit.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="WaitForSingleObject")> _
	Public Function WaitForSingleObjectKernel(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="WaitForSingleObject")> _
	Public Function WaitForSingleObject(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' This blocks until the target window's thread has processed the message, so sending to a hung
	''' window hangs the caller.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
	Private Function SendMessage(ByVal p0 As IntPtr, ByVal p1 As UInt32, ByVal p2 As IntPtr, ByVal p3 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' MessageData is passed ByRef, so lParam points to a copy that is valid only for the duration
	''' of the call.
	''' </summary>
	<DllImport("user32", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
	Private Function SendMessageData(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As IntPtr, ByRef p3 As MessageData) As Boolean
	End Function

	''' <summary>
	''' This has the same kernel32 entry as CloseHandle and is used where a desktop process or
	''' thread handle is released.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
	Public Function CloseHandleKernel(ByVal p0 As IntPtr) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="CloseHandle")> _
	Public Function CloseProcessHandleCe(ByVal p0 As IntPtr) As Int32
	End Function

	''' <summary>
	''' Here the Kernel-suffixed name is desktop and OpenProcess binds coredll.dll. The arguments
	''' are the access mask, the inherit flag and the process ID. Zero means failure.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="OpenProcess")> _
	Public Function OpenProcessKernel(ByVal p0 As Int32, ByVal p1 As Boolean, ByVal p2 As UInt32) As IntPtr
	End Function

	<DllImport("coredll.dll", EntryPoint:="OpenProcess")> _
	Public Function OpenProcess(ByVal p0 As Int32, ByVal p1 As Boolean, ByVal p2 As UInt32) As IntPtr
	End Function

	''' <summary>
	''' The handle must come from OpenProcess with terminate access. The target gets no chance to
	''' clean up.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="TerminateProcess")> _
	Public Function TerminateProcessKernel(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="TerminateProcess")> _
	Public Function TerminateProcess(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Int32
	End Function

	''' <summary>
	''' The arguments are the flags and the process ID; 0 means the current process when that
	''' matters. Failure returns INVALID_HANDLE_VALUE. On CE, close the result with
	''' CloseToolhelp32Snapshot.
	''' </summary>
	<DllImport("toolhelp.dll", EntryPoint:="CreateToolhelp32Snapshot")> _
	Public Function CreateToolhelp32SnapshotCe(ByVal p0 As UInt32, ByVal p1 As UInt32) As IntPtr
	End Function

	''' <summary>
	''' On desktop Windows the snapshot is an ordinary kernel handle and is closed with
	''' CloseSnapshotHandle.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="CreateToolhelp32Snapshot")> _
	Public Function CreateToolhelp32Snapshot(ByVal p0 As UInt32, ByVal p1 As UInt32) As IntPtr
	End Function

	<DllImport("toolhelp.dll", EntryPoint:="CloseToolhelp32Snapshot")> _
	Public Function CloseToolhelp32Snapshot(ByVal p0 As IntPtr) As Int32
	End Function

	<DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
	Public Function CloseSnapshotHandle(ByVal p0 As IntPtr) As Int32
	End Function

	''' <summary>
	''' Before this call, the byte buffer's first four bytes must hold the buffer size, because the
	''' native side reads them as the PROCESSENTRY32 size field. After that, call Process32Next
	''' until it returns zero.
	''' </summary>
	<DllImport("toolhelp.dll", EntryPoint:="Process32First")> _
	Public Function Process32FirstCe(ByVal p0 As IntPtr, ByVal p1() As Byte) As Int32
	End Function

	''' <summary>
	''' This is the desktop first-entry call, with the same size-prefixed buffer.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="Process32First")> _
	Public Function Process32First(ByVal p0 As IntPtr, ByVal p1() As Byte) As Int32
	End Function

	''' <summary>
	''' This reuses the buffer filled by Process32FirstCe. A zero return ends the walk.
	''' </summary>
	<DllImport("toolhelp.dll", EntryPoint:="Process32Next")> _
	Public Function Process32NextCe(ByVal p0 As IntPtr, ByVal p1() As Byte) As Int32
	End Function

	''' <summary>
	''' This is the desktop next-entry call, with the same loop rule.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="Process32Next")> _
	Public Function Process32Next(ByVal p0 As IntPtr, ByVal p1() As Byte) As Int32
	End Function

	''' <summary>
	''' This asks CE to clear the object store on the next warm boot, so stored files and settings
	''' are lost.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetCleanRebootFlag")> _
	Public Sub SetCleanRebootFlag()
	End Sub

	''' <summary>
	''' The arguments are the control code, the input pointer and its size, the output buffer and
	''' its size. p5 receives the bytes actually returned.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="KernelIoControl")> _
	Public Function KernelIoControl(ByVal p0 As Int32, ByVal p1 As IntPtr, ByVal p2 As Int32, ByVal p3() As Byte, ByVal p4 As Int32, ByRef p5 As Int32) As Int32
	End Function

	''' <summary>
	''' Desktop shutdown or reboot through this call fails unless the process holds the shutdown
	''' privilege.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="ExitWindowsEx")> _
	Public Function ExitWindowsEx(ByVal p0 As Int32, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' The arguments are a state name pointer, state flags and options. IntPtr.Zero for the name
	''' makes the flags decide the state.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetSystemPowerState")> _
	Public Function SetSystemPowerState(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32) As Int32
	End Function

	''' <summary>
	''' Use the clipboard in this order: Open, Empty, Set and Close. Opening fails while another
	''' window holds the clipboard, so retry rather than skip the Close.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="OpenClipboard")> _
	Public Function OpenClipboardCe(ByVal p0 As IntPtr) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="OpenClipboard")> _
	Public Function OpenClipboard(ByVal p0 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' Unlike the other pairs, this unsuffixed name binds coredll.dll, and the user32 version is
	''' CloseClipboardUser.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="CloseClipboard")> _
	Public Function CloseClipboard() As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="CloseClipboard")> _
	Public Function CloseClipboardUser() As Boolean
	End Function

	<DllImport("coredll.dll", EntryPoint:="EmptyClipboard")> _
	Public Function EmptyClipboardCe() As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="EmptyClipboard")> _
	Public Function EmptyClipboard() As Boolean
	End Function

	''' <summary>
	''' The returned handle belongs to the clipboard and must not be freed. Copy the data before
	''' closing.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetClipboardData")> _
	Public Function GetClipboardDataCe(ByVal p0 As Int32) As IntPtr
	End Function

	<DllImport("user32.dll", EntryPoint:="GetClipboardData")> _
	Public Function GetClipboardData(ByVal p0 As Int32) As IntPtr
	End Function

	''' <summary>
	''' On success, the system takes ownership of the memory handle, so the caller must not free it
	''' afterwards.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetClipboardData")> _
	Public Function SetClipboardDataCe(ByVal p0 As Int32, ByVal p1 As IntPtr) As Boolean
	End Function

	<DllImport("user32.dll", EntryPoint:="SetClipboardData")> _
	Public Function SetClipboardData(ByVal p0 As Int32, ByVal p1 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' On CE this allocates memory for clipboard data. Release it with LocalFree only if
	''' SetClipboardData did not take ownership.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="LocalAlloc")> _
	Public Function LocalAlloc(ByVal p0 As Int32, ByVal p1 As Int32) As IntPtr
	End Function

	''' <summary>
	''' Desktop clipboard data must be movable global memory. Lock it to get a writable pointer and
	''' unlock it before handing it over.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="GlobalAlloc")> _
	Public Function GlobalAlloc(ByVal p0 As Int32, ByVal p1 As Int32) As IntPtr
	End Function

	<DllImport("kernel32.dll", EntryPoint:="GlobalLock")> _
	Public Function GlobalLock(ByVal p0 As IntPtr) As IntPtr
	End Function

	<DllImport("kernel32.dll", EntryPoint:="GlobalUnlock")> _
	Public Function GlobalUnlock(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' The native call returns NULL on success, so a False result here means the memory was freed.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="LocalFree")> _
	Public Function LocalFree(ByVal p0 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' The same inverted meaning applies here: False means success.
	''' </summary>
	<DllImport("kernel32.dll", EntryPoint:="GlobalFree")> _
	Public Function GlobalFree(ByVal p0 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' This is normally called twice. The first call, with a zero pointer, writes the required size
	''' into p1. Allocate that many bytes, then call again.
	''' </summary>
	<DllImport("iphlpapi.dll", EntryPoint:="GetAdaptersInfo")> _
	Public Function GetAdaptersInfoCe(ByVal p0 As IntPtr, ByRef p1 As UInt64) As Int32
	End Function

	''' <summary>
	''' Both declarations bind iphlpapi.dll, with the same two-step size pattern.
	''' </summary>
	<DllImport("iphlpapi.dll", EntryPoint:="GetAdaptersInfo")> _
	Public Function GetAdaptersInfo(ByVal p0 As IntPtr, ByRef p1 As UInt64) As Int32
	End Function

	''' <summary>
	''' The pointer refers to process-owned UTF-16 text. Read it with Marshal.PtrToStringUni and do
	''' not free it.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetCommandLineW", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Public Function GetCommandLineWCe() As IntPtr
	End Function

	<DllImport("kernel32.dll", EntryPoint:="GetCommandLineW", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Public Function GetCommandLineW() As IntPtr
	End Function

	''' <summary>
	''' This returns the object previously selected. Reselect that object before deleting the one
	''' you selected.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SelectObject")> _
	Private Function SelectObjectCe(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="SelectObject")> _
	Private Function SelectObject(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' An object must be deselected from every DC before deletion.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="DeleteObject")> _
	Private Function DeleteObjectCe(ByVal p0 As IntPtr) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="DeleteObject")> _
	Private Function DeleteObject(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' p3 holds the options, p4 points to an optional rectangle, p5 is the text, p6 is its
	''' character count and p7 points to optional spacing values. The entry is fixed to the W
	''' export, so text goes out as UTF-16.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="ExtTextOutW", CharSet:=CharSet.Auto)> _
	Private Function ExtTextOutCe(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As IntPtr, ByVal p5 As String, ByVal p6 As Int32, ByVal p7 As IntPtr) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="ExtTextOutW", CharSet:=CharSet.Auto)>
	Private Function ExtTextOut(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As IntPtr, ByVal p5 As String, ByVal p6 As Int32, ByVal p7 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' This returns the previous mode, or zero on failure. Restore that mode after drawing.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetBkMode")> _
	Private Function SetBkModeCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("gdi32.dll", EntryPoint:="SetBkMode")> _
	Private Function SetBkMode(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' Here the unsuffixed name binds coredll.dll and the Gdi-suffixed name binds gdi32.dll. The
	''' colour uses BGR order, and the previous colour is returned.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetTextColor")> _
	Public Function SetTextColor(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("gdi32.dll", EntryPoint:="SetTextColor")> _
	Public Function SetTextColorGdi(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' p0 points to unmanaged memory laid out as the native font description. The returned font
	''' must be freed with DeleteObject once deselected.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="CreateFontIndirect")> _
	Private Function CreateFontIndirectCe(ByVal p0 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' This binds the ANSI export, so the memory must follow the ANSI layout with single-byte
	''' face-name characters.
	''' </summary>
	<DllImport("gdi32.dll", EntryPoint:="CreateFontIndirectA")> _
	Private Function CreateFontIndirect(ByVal p0 As IntPtr) As IntPtr
	End Function

	<DllImport("coredll.dll", EntryPoint:="GetDeviceCaps")> _
	Private Function GetDeviceCapsCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")> _
	Private Function GetDeviceCaps(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	''' <summary>
	''' Passing IntPtr.Zero makes a memory DC compatible with the screen. Pair each one with
	''' DeleteDC.
	''' </summary>
	<DllImport("gdi32", EntryPoint:="CreateCompatibleDC", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Function CreateCompatibleDC(ByVal p0 As IntPtr) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="DeleteDC", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Function DeleteDC(ByVal p0 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' The arguments are the destination DC, rectangle, source DC, source rectangle and raster
	''' operation. Differing sizes make the call stretch or shrink the image.
	''' </summary>
	<DllImport("gdi32.dll", EntryPoint:="StretchBlt", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Function StretchBlt(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32, ByVal p5 As IntPtr,
															ByVal p6 As Int32, ByVal p7 As Int32, ByVal p8 As Int32, ByVal p9 As Int32, ByVal p10 As Int32) As Boolean
	End Function

	''' <summary>
	''' This copies a same-size block from the source DC at (p6, p7) to the destination, using the
	''' raster operation in p8.
	''' </summary>
	<DllImport("gdi32", EntryPoint:="BitBlt", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
	Public Function BitBlt(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32, ByVal p5 As IntPtr,
										ByVal p6 As Int32, ByVal p7 As Int32, ByVal p8 As Int32) As Int32
	End Function

	''' <summary>
	''' To find every match in turn, pass the previous result as p1. A zero return ends the search.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="FindWindowEx", CharSet:=CharSet.Auto, SetLastError:=True)>
	Public Function FindWindowEx(ByVal p0 As IntPtr, ByVal p1 As IntPtr, ByVal p2 As String, ByVal p3 As String) As IntPtr
	End Function

	''' <summary>
	''' Each DC obtained here must be returned with ReleaseDCCe from the same thread.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetDCEx")> _
	Private Function GetDCExCe(ByVal p0 As IntPtr, ByVal p1 As IntPtr, ByVal p2 As Int32) As IntPtr
	End Function

	<DllImport("coredll.dll", EntryPoint:="CreatePen")> _
	Private Function CreatePenCe(ByVal p0 As Int32, ByVal p1 As Int32, ByVal p2 As Int32) As IntPtr
	End Function

	''' <summary>
	''' This returns the previous mix mode so it can be restored.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="SetROP2")> _
	Private Function SetROP2Ce(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="SetBkColor")> _
	Private Function SetBkColorCe(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("coredll.dll", EntryPoint:="Rectangle")>
	Private Function DrawRectangleCe(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32) As Boolean
	End Function

	''' <summary>
	''' Stock objects are owned by the system and must not be passed to DeleteObject.
	''' </summary>
	<DllImport("coredll.dll", EntryPoint:="GetStockObject")>
	Private Function GetStockObjectCe(ByVal p0 As Int32) As IntPtr
	End Function

	<DllImport("coredll.dll", EntryPoint:="ReleaseDC")>
	Private Function ReleaseDCCe(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' CreateDC with the display driver name gives a DC for the whole screen. It must be freed with
	''' DeleteDC, not ReleaseDC.
	''' </summary>
	<DllImport("gdi32.dll", EntryPoint:="CreateDC")>
	Private Function CreateDC(ByVal p0 As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As IntPtr) As IntPtr
	End Function

	''' <summary>
	''' The result is a BGR COLORREF, or CLR_INVALID when the point lies outside the DC's clipping
	''' region.
	''' </summary>
	<DllImport("gdi32.dll", EntryPoint:="GetPixel")> _
	Private Function GetPixel(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32) As Int32
	End Function

	<DllImport("user32.dll", EntryPoint:="GetDCEx")> _
	Private Function GetDCEx(ByVal p0 As IntPtr, ByVal p1 As IntPtr, ByVal p2 As Int32) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="CreatePen")> _
	Private Function CreatePen(ByVal p0 As Int32, ByVal p1 As Int32, ByVal p2 As Int32) As IntPtr
	End Function

	<DllImport("gdi32.dll", EntryPoint:="SetROP2")> _
	Private Function SetROP2(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("gdi32.dll", EntryPoint:="SetBkColor")> _
	Private Function SetBkColor(ByVal p0 As IntPtr, ByVal p1 As Int32) As Int32
	End Function

	<DllImport("gdi32.dll", EntryPoint:="Rectangle")>
	Private Function DrawRectangle(ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32, ByVal p3 As Int32, ByVal p4 As Int32) As Boolean
	End Function

	<DllImport("gdi32.dll", EntryPoint:="GetStockObject")>
	Private Function GetStockObject(ByVal p0 As Int32) As IntPtr
	End Function

	<DllImport("user32.dll", EntryPoint:="ReleaseDC")>
	Private Function ReleaseDC(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Boolean
	End Function

	''' <summary>
	''' Set _cbSize to Marshal.SizeOf(GetType(LastInputInfo)) before the call. _dwTime is the tick
	''' count at the last input, so idle time is TickCount - _dwTime; for example, 120000 - 115000 =
	''' 5000 ms.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetLastInputInfo")> _
	Public Function GetLastInputInfo(ByRef p0 As LastInputInfo) As Boolean
	End Function

	''' <summary>
	''' p0 selects the metric, such as a screen dimension. The result is zero when the index is
	''' unknown.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="GetSystemMetrics", CharSet:=CharSet.Auto, ExactSpelling:=True)>
	Public Function GetSystemMetrics(ByVal p0 As Int32) As Int32
	End Function

#End Region

#Region "[ struct ]"
	''' <summary>
	''' Public fields start at zero or IntPtr.Zero until they are assigned.
	''' </summary>
	Public Class NativeState
		Public _handleValue As IntPtr
		Public _windowHandle As IntPtr
		Public _width As Integer
		Public _height As Integer
	End Class

	''' <summary>
	''' This is laid out sequentially and passed ByRef to SendMessageData, so the field order is the
	''' native layout.
	''' </summary>
	Public Structure MessageData
		Dim _wParamLow As Int32
		Dim _wParamHigh As Int32
		Dim _lParam As IntPtr
	End Structure

	Friend Structure VersionInfo
		Friend _major As Int32
		Friend _minor As Int32
		Friend _build As Int32
	End Structure

	''' <summary>
	''' These fields follow the native keyboard input order: key, scan code, flags, time and extra
	''' info, 16 bytes in total.
	''' </summary>
	Private Structure KeyboardInput
		Dim _virtualKey As Int16
		Dim _scanCode As Int16
		Dim _flags As Int32
		Dim _time As Int32
		Dim _extraInfo As Int32
	End Structure

	''' <summary>
	''' The sequential layout follows the native startup-information order. _cb must hold the
	''' structure's byte size before any native use.
	''' </summary>
	Public Structure ProcessStartInfo
		Dim _cb As Int32
		Dim _reserved As String
		Dim _desktop As String
		Dim _title As String
		Dim _x As Int32
		Dim _y As Int32
		Dim _xSize As Int32
		Dim _ySize As Int32
		Dim _xCountChars As Int32
		Dim _yCountChars As Int32
		Dim _fillAttribute As Int32
		Dim _flags As Int32
		Dim _showWindow As Int16
		Dim _reserved2Size As Int16
		Dim _reserved2 As IntPtr
		Dim _stdInput As IntPtr
		Dim _stdOutput As IntPtr
		Dim _stdError As IntPtr
	End Structure

	''' <summary>
	''' All three input variants overlay the same bytes at offset 4, so writing one overwrites the
	''' others. _type at offset 0 tells the system which one to read.
	''' </summary>
	<StructLayout(LayoutKind.Explicit)>
	Private Structure InputEvent
		<FieldOffset(0)>
		Public _type As Int32
		<FieldOffset(4)>
		Public _mouse As MonitorInfo
		<FieldOffset(4)>
		Public _keyboard As KeyboardInput
		<FieldOffset(4)>
		Public _hardware As HardwareInput
	End Structure

	''' <summary>
	''' This is 8 bytes: the message followed by two 16-bit parameter halves.
	''' </summary>
	Private Structure HardwareInput
		Dim _message As Int32
		Dim _paramLow As Int16
		Dim _paramHigh As Int16
	End Structure

	''' <summary>
	''' Both fields are marshaled as unsigned 32-bit values to match the native structure.
	''' </summary>
	Public Structure LastInputInfo
		<MarshalAs(UnmanagedType.U4)>
		Public _cbSize As Integer
		<MarshalAs(UnmanagedType.U4)>
		Public _dwTime As Integer
	End Structure

	''' <summary>
	''' The Unicode charset and LPWStr fields make every path string go out as UTF-16. The field
	''' order must stay as declared for the shell to read it.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
	Public Structure FileOperation
		Public _windowHandle As IntPtr
		Public _function As Int32
		<MarshalAs(UnmanagedType.LPWStr)>
		Public _sourcePath As String
		<MarshalAs(UnmanagedType.LPWStr)>
		Public _destinationPath As String
		Public _flags As Int32
		''' <summary>
		''' This is marshaled as a 4-byte Win32 BOOL. The shell sets it when the user cancels part
		''' of the operation.
		''' </summary>
		Public _anyOperationsAborted As Boolean
		Public _nameMappings As IntPtr
		<MarshalAs(UnmanagedType.LPWStr)>
		Public _progressTitle As String
	End Structure

	Public Structure ProcessEntry
		Dim _id As Int32
		Dim _handle As IntPtr
		Dim _enabled As Boolean
	End Structure

	''' <summary>
	''' Eight unsigned 32-bit fields. Memory totals above 4 GB cannot fit in them.
	''' </summary>
	Public Structure MemoryStatus
		Dim _structLength As UInt32
		Dim _memoryLoad As UInt32
		Dim _totalPhysical As UInt32
		Dim _availablePhysical As UInt32
		Dim _totalPageFile As UInt32
		Dim _availablePageFile As UInt32
		Dim _totalVirtual As UInt32
		Dim _availableVirtual As UInt32
	End Structure

	''' <summary>
	''' These fields follow the native mouse input order and total 24 bytes, which sets the 28-byte
	''' InputEvent size.
	''' </summary>
	Private Structure MonitorInfo
		Dim _dx As Int32
		Dim _dy As Int32
		Dim _mouseData As Int32
		Dim _flags As Int32
		Dim _time As Int32
		Dim _extraInfo As Int32
	End Structure

	''' <summary>
	''' There are eight 16-bit fields in native order. Month runs 1–12 and day of week runs 0–6,
	''' starting on Sunday.
	''' </summary>
	Public Structure SystemTime
		Dim _year As Int16
		Dim _month As Int16
		Dim _dayOfWeek As Int16
		Dim _day As Int16
		Dim _hour As Int16
		Dim _minute As Int16
		Dim _second As Int16
		Dim _milliseconds As Int16
	End Structure

	Public Structure Point2
		Dim _x As Int32
		Dim _y As Int32
	End Structure

	''' <summary>
	''' The two handles are owned by the caller after CreateProcess and must each be closed. The IDs
	''' need no cleanup.
	''' </summary>
	Public Structure ProcessInformation
		Dim _processHandle As IntPtr
		Dim _threadHandle As IntPtr
		Dim _processId As Int32
		Dim _threadId As Int32
	End Structure
#End Region

#Region "[ Function ]"
	''' <summary>
	''' The result is Nothing, which converts to IntPtr.Zero for any input.
	''' </summary>
	Function GetNullHandle(ByVal a As IntPtr, ByVal b As Int32) As IntPtr
		Return Nothing
	End Function

	Function RemoveMenuItem(ByVal a As IntPtr, ByVal b As Int32, ByVal c As Int32) As Int32
		Return 0
	End Function

	Sub ResetState()
	End Sub

	Sub ClearState()
	End Sub

	''' <summary>
	''' This returns True for any arguments, so a free-space check through it always passes.
	''' </summary>
	Function HasFreeSpace(ByVal a As Object, ByVal b As Object, ByVal c As Int64) As Boolean
		Return True
	End Function

	Function GetFreeDiskSpace(ByVal a As Object) As Int64
		Return 0L
	End Function

	Function GetTotalDiskSpace(ByVal a As Object) As Int64
		Return 0L
	End Function

	Function CreateFileHandle(ByVal a As Object, ByVal b As FileAccessFlags, ByVal c As FileShareFlags, ByVal d As IntPtr, ByVal e As SecurityAttributes, ByVal g As FileCreationMode, ByVal h As IntPtr) As IntPtr
		Return Nothing
	End Function

	Function WriteFileData(ByVal a As IntPtr, ByVal b As Object, ByVal c As Int32, ByRef d As Int32, ByVal e As IntPtr) As Int32
		Return 0
	End Function

	Function CloseFileHandle(ByVal a As IntPtr) As Int32
		Return 0
	End Function

	Sub CopyFiles(ByVal a As Object, ByVal b As Object)
	End Sub

	Function GetSystemColor(ByVal a As Int32) As Int32
		Return 0
	End Function

	Function SetWindowEnabled(ByVal a As IntPtr, ByVal b As Boolean) As Boolean
		Return True
	End Function

	Function ActivateWindow(ByVal a As Int32) As Boolean
		Return True
	End Function

	Function GetWindowProcessId(ByVal a As IntPtr, ByRef b As Int32) As Int32
		Return 0
	End Function

	Function ReadWindowText(ByVal a As IntPtr, ByVal b As Object, ByVal c As Int32) As Int32
		Return 0
	End Function

	Function ReadWindowTextBuffer(ByVal a As IntPtr, ByVal b As Object, ByVal c As Int32) As Int32
		Return 0
	End Function

	''' <summary>
	''' This returns Nothing rather than an empty string, so calling a String member on the result
	''' throws.
	''' </summary>
	Function GetWindowCaption(ByVal a As IntPtr) As String
		Return Nothing
	End Function

	Function ReadClassName(ByVal a As IntPtr, ByVal b As Object, ByVal c As Int32) As Int32
		Return 0
	End Function

	Function GetWindowClassName(ByVal a As IntPtr) As String
		Return Nothing
	End Function

	Function GetWindowTitle(ByVal a As IntPtr) As String
		Return Nothing
	End Function

	Function FindTopWindow(ByVal a As IntPtr) As IntPtr
		Return Nothing
	End Function

	Function ChangeWindowText(ByVal a As IntPtr, ByVal b As Object) As Boolean
		Return True
	End Function

	Function FindRelatedWindow(ByVal a As IntPtr, ByRef b As Int32) As IntPtr
		Return Nothing
	End Function

	Function GetDesktopHandle() As IntPtr
		Return Nothing
	End Function

	Function GetParentHandle(ByVal a As IntPtr) As IntPtr
		Return Nothing
	End Function

	Function CheckWindowVisible(ByVal a As IntPtr) As Int32
		Return 0
	End Function

	Function ListWindows(ByVal a As Int32, ByVal b As Int32) As Boolean
		Return True
	End Function

	Function EnumerateTopWindows(ByVal a As Int32, ByVal b As Int32) As Boolean
		Return True
	End Function

	Function EnumerateChildWindows(ByVal a As Int32, ByVal b As Int32) As Boolean
		Return True
	End Function

	Function FindProcessWindow(ByVal a As Int32, ByVal b As Object) As Int32
		Return 0
	End Function

	Function GetProcessWindow(ByVal a As Int32) As Int32
		Return 0
	End Function

	Function FindWindowHandleByName(ByVal a As Object) As Int32
		Return 0
	End Function

	Function ListWindowsWithCallback(ByVal a As IntPtr, ByVal b As IntPtr) As Int32
		Return 0
	End Function

	Function GetActiveForegroundWindow() As IntPtr
		Return Nothing
	End Function

	Function BringWindowToFront(ByVal a As IntPtr) As Boolean
		Return True
	End Function

	Function FindWindowHandle(ByVal a As Object, ByVal b As Object) As IntPtr
		Return Nothing
	End Function

	Function FindWindowByTitle(ByVal a As Object) As IntPtr
		Return Nothing
	End Function

	Function FindWindowByClassName(ByVal a As Object) As IntPtr
		Return Nothing
	End Function

	Function MoveWindowTo(ByVal a As IntPtr, ByVal b As IntPtr, ByVal c As Int32, ByVal d As Int32, ByVal e As Int32, ByVal g As Int32, ByVal h As Int32) As Boolean
		Return True
	End Function

	Function MoveCursor(ByVal a As Int32, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function ReadCursorPosition(ByRef a As Point2) As Int32
		Return 0
	End Function

	Sub ClickAt(ByVal a As Int32, ByVal b As Int32)
	End Sub
	Sub Click()
	End Sub

	Function ChangeDisplayMode(ByVal a As Int32) As Int32
		Return 0
	End Function

	Function ShowWindowState(ByVal a As IntPtr, ByVal b As Int32) As Boolean
		Return True
	End Function

	Function SetCursorVisible(ByVal a As Int32) As Boolean
		Return True
	End Function

	Function PlaySoundFile(ByVal a As Object, ByVal b As Int32) As Int32
		Return 0
	End Function

	Sub ReadLocalTime(ByRef a As SystemTime)
	End Sub
	Function WriteLocalTime(ByRef a As SystemTime) As Int32
		Return 0
	End Function

	Function StartProcess(ByVal a As Object, ByVal b As Object) As Int32
		Return 0
	End Function

	Function CreateProcessWithInfo(ByVal a As Object, ByVal b As Object, ByVal c As IntPtr, ByVal d As IntPtr, ByVal e As Int32, ByVal g As Int32, ByVal h As IntPtr, ByVal i As IntPtr, ByRef m As ProcessStartInfo, ByRef o As ProcessInformation) As Int32
		Return 0
	End Function

	Function CreateProcessEx(ByVal a As Object, ByVal b As Object, ByVal c As IntPtr, ByVal d As IntPtr, ByVal e As Int32, ByVal g As Int32, ByVal h As IntPtr, ByVal i As IntPtr, ByRef m As ProcessStartInfo, ByRef o As ProcessInformation) As Int32
		Return 0
	End Function

	Function ReadKeyState(ByVal a As Int32) As Int16
		Return 0
	End Function

	Function ScanKey(ByVal a As Byte, ByVal b As Int32) As Int16
		Return 0
	End Function

	Function SendKeyEvent(ByVal a As Byte, ByVal b As Byte, ByVal c As Int32, ByVal d As Int32) As Int32
		Return 0
	End Function

	Function SendTextToWindow(ByVal a As IntPtr, ByVal b As Object, ByVal c As Object) As Int32
		Return 0
	End Function

	Function ReadAsyncKeyState(ByVal a As Int32) As Int16
		Return 0
	End Function

	Function SendText(ByVal a As Object) As Int32
		Return 0
	End Function

	Sub TypeText(ByVal a As Object)
	End Sub

	''' <summary>
	''' b is optional, so callers may pass only the message object.
	''' </summary>
	Sub ShowMessage(ByVal a As Object, Optional ByVal b As String = "")
	End Sub

	Sub ResetIdleTimer()
	End Sub
	Sub SuppressStandby()
	End Sub

	Sub RestoreStandby()
	End Sub

	Sub ReadMemoryStatus(ByRef a As MemoryStatus)
	End Sub

	Private Function FormatSize(ByVal a As Double) As String
		Return Nothing
	End Function

	''' <summary>
	''' a is ByRef, yet the body leaves it unchanged and returns 0.
	''' </summary>
	Function TryParseDouble(ByRef a As String) As Double
		Return 0
	End Function

	Sub ReleaseResources()
	End Sub

	Function WaitForHandle(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Sub SendCloseMessage(ByVal a As IntPtr)
	End Sub
	Sub SendQuitMessage(ByVal a As IntPtr)
	End Sub

	Sub SendCommand(ByVal a As IntPtr, ByVal b As Int32)
	End Sub

	Sub SendTextMessage(ByVal a As IntPtr, ByVal b As Object)
	End Sub
	Sub KillProcessByName(ByVal a As Object)
	End Sub

	Sub KillProcessById(ByVal a As Int32)
	End Sub

	Function RebootDevice() As Boolean
		Return True
	End Function
	Function CreateSnapshot(ByVal a As UInt32, ByVal b As UInt32) As IntPtr
		Return Nothing
	End Function

	Function CloseSnapshot(ByVal a As IntPtr) As Int32
		Return 0
	End Function

	Function FirstProcess(ByVal a As IntPtr, ByVal b As Object) As Int32
		Return 0
	End Function

	Function NextProcess(ByVal a As IntPtr, ByVal b As Object) As Int32
		Return 0
	End Function

	Function IsEnvironmentReady() As Boolean
		Return True
	End Function

	Function ShutdownSystem() As Boolean
		Return True
	End Function

	Function SuspendSystem() As Boolean
		Return True
	End Function

	Function GetEnvironmentText() As String
		Return Nothing
	End Function

	Function SetClipboardText(ByVal a As Object) As Boolean
		Return True
	End Function

	Function ReadAdaptersInfo(ByVal a As IntPtr, ByRef b As UInt64) As Int32
		Return 0
	End Function

	Function AllocateMemory(ByVal a As Int64) As IntPtr
		Return Nothing
	End Function

	Function FreeMemory(ByVal a As IntPtr) As Int64
		Return 0L
	End Function

	Function GetCurrentUserName() As String
		Return Nothing
	End Function

	Function GetComputerName() As String
		Return Nothing
	End Function

	Function GetWindowsDirectory() As String
		Return Nothing
	End Function

	Function SelectGdiObject(ByVal a As IntPtr, ByVal b As IntPtr) As IntPtr
		Return Nothing
	End Function

	Function DeleteGdiObject(ByVal a As IntPtr) As IntPtr
		Return Nothing
	End Function

	''' <summary>
	''' d is passed ByVal, so the rectangle is copied and any changes inside stay local.
	''' </summary>
	Function DrawTextOut(ByVal a As IntPtr, ByVal b As Int32, ByVal c As Int32, ByVal d As CALROZO.CFont.RECT1, ByVal e As Object, ByVal g As Int32) As IntPtr
		Return Nothing
	End Function

	Function DrawText(ByVal a As IntPtr, ByVal b As Int32, ByVal c As Int32, ByVal d As Object, ByVal e As Int32) As IntPtr
		Return Nothing
	End Function

	Function SetBackgroundMode(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function SetForeColor(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function CreateFontFromLogFont(ByVal a As IntPtr) As IntPtr
		Return Nothing
	End Function

	Function QueryDeviceCaps(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function ReadScreenPixel(ByVal a As Int32, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function GetDeviceContext(ByVal a As IntPtr, ByVal b As IntPtr, ByVal c As Int32) As IntPtr
		Return Nothing
	End Function

	Function CreateDrawingPen(ByVal a As Int32, ByVal b As Int32, ByVal c As Int32) As IntPtr
		Return Nothing
	End Function

	Function SetDrawMode(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function SetBackgroundColor(ByVal a As IntPtr, ByVal b As Int32) As Int32
		Return 0
	End Function

	Function DrawFrame(ByVal a As IntPtr, ByVal b As Int32, ByVal c As Int32, ByVal d As Int32, ByVal e As Int32) As Boolean
		Return True
	End Function

	Function GetStockGdiObject(ByVal a As Int32) As IntPtr
		Return Nothing
	End Function

	''' <summary>
	''' This returns True for any DC and window pair without releasing anything.
	''' </summary>
	Function ReleaseDeviceContext(ByVal a As IntPtr, ByVal b As IntPtr) As Boolean
		Return True
	End Function
#End Region

End Module
End Namespace
