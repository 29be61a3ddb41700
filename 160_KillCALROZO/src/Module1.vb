' Finds running processes whose executable name starts with "calrozo.exe" or "vokplus.exe" and
' terminates them, but only when the platform value is 3. Main calls
' CProcess.KillCALROZOInstances. That method takes a Toolhelp process snapshot, walks it with
' Process32First and Process32Next into one raw byte buffer, and decodes each entry through
' PROCESSENTRY32. The wrapper functions at the bottom choose the toolhelp.dll or kernel32.dll
' import from the platform value. They swallow exceptions, returning zero, which ends the walk.
Option Strict Off
Imports System.Runtime.InteropServices

Module Module1

    Public Const INVALID_HANDLE_VALUE As Integer = -1
    Public Const PROCESS_TERMINATE As Integer = 1
    Public Const TH32CS_SNAPHEAPLIST As Integer = 1
    Public Const TH32CS_SNAPPROCESS As Integer = 2
    Public Const TH32CS_SNAPTHREAD As Integer = 4
    Public Const TH32CS_SNAPMODULE As Integer = 8
    Public Const TH32CS_SNAPMODULE32 As Integer = 16
    Public Const TH32CS_SNAPALL As Integer = 8
    Public Const TH32CS_INHERIT As Integer = &H80000000

    ''' <summary>
    ''' Managed view of the native process entry, kept as a flat byte buffer so the P/Invoke calls
    ''' can fill it directly as Byte() without marshalling attributes.
    ''' </summary>
    Public Class PROCESSENTRY32

        ''' <summary>
        ''' Each field is 4 bytes, so each offset is the previous one plus 4 up to the name field.
        ''' </summary>
        Public Const SizeOffset As Integer = 0
        Public Const UsageOffset As Integer = 4
        Public Const ProcessIDOffset As Integer = 8
        Public Const DefaultHeapIDOffset As Integer = 12
        Public Const ModuleIDOffset As Integer = 16
        Public Const ThreadsOffset As Integer = 20
        Public Const ParentProcessIDOffset As Integer = 24
        Public Const PriClassBaseOffset As Integer = 28
        Public Const dwFlagsOffset As Integer = 32
        ''' <summary>
        ''' The name field spans offsets 36 to 555, that is 260 two-byte characters (36 + 260 * 2 =
        ''' 556), which is why MemoryBaseOffset follows at 556.
        ''' </summary>
        Public Const ExeFileOffset As Integer = 36
        Public Const MemoryBaseOffset As Integer = 556
        Public Const AccessKeyOffset As Integer = 560
        Public Const Size As Integer = 564
        Public Const MAX_PATH As Integer = 260

        Public dwSize As UInt32
        Public cntUsage As UInt32
        Public th32ProcessID As UInt32
        Public th32DefaultHeapID As UInt32
        Public th32ModuleID As UInt32
        Public cntThreads As UInt32
        Public th32ParentProcessID As UInt32
        Public pcPriClassBase As Integer
        Public dwFlags As UInt32
        Public szExeFile As String
        Public th32MemoryBase As UInt32
        Public th32AccessKey As UInt32

        ''' <summary>
        ''' Writes only dwSize (564) into the first four bytes; the native enumeration calls read
        ''' that field to learn the structure size, so the buffer must come from here before
        ''' Process32First.
        ''' </summary>
        Public Function ToByteArray() As Byte()
            Dim btData(564) As Byte
            SetUInt(btData, SizeOffset, Size)
            Return btData
        End Function

        Private Shared Function GetUInt(ByVal aData() As Byte, ByVal Offset As Integer) As UInt32
            Return BitConverter.ToUInt32(aData, Offset)
        End Function

        ''' <summary>
        ''' BitConverter produces the machine's byte order, four bytes for an Integer, copied over
        ''' the buffer at Offset.
        ''' </summary>
        Private Shared Sub SetUInt(ByVal aData() As Byte, ByVal Offset As Integer, ByVal Value As Integer)
            Dim aBytes() As Byte = BitConverter.GetBytes(Value)
            Buffer.BlockCopy(aBytes, 0, aData, Offset, aBytes.Length)
        End Sub

        ''' <summary>
        ''' Decodes Length bytes, not characters, so 260 bytes become 130 UTF-16 characters under
        ''' the Unicode branch; other platforms use the system default code page.
        ''' </summary>
        Private Shared Function GetString(ByVal aData() As Byte, ByVal Offset As Integer, ByVal Length As Integer) As String
            Dim sResult As String = String.Empty
            If Environment.OSVersion.Platform = 3 Then
                sResult = System.Text.Encoding.Unicode.GetString(aData, Offset, Length)
            Else
                sResult = System.Text.Encoding.Default.GetString(aData, Offset, Length)
            End If
            Return sResult
        End Function

        ''' <summary>
        ''' Cuts the name at its first NUL, dropping the padding left from the fixed-size buffer.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return szExeFile.Substring(0, szExeFile.IndexOf(ControlChars.NullChar))
            End Get
        End Property

        Public ReadOnly Property PID() As ULong
            Get
                Return Convert.ToUInt64(th32ProcessID)
            End Get
        End Property

        Public ReadOnly Property BaseAddress() As ULong
            Get
                Return Convert.ToUInt64(th32MemoryBase)
            End Get
        End Property

        Public ReadOnly Property ThreadCount() As ULong
            Get
                Return Convert.ToUInt64(cntThreads)
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Unpacks a buffer filled by Process32First or Process32Next, reading every field at its
        ''' fixed offset.
        ''' </summary>
        Public Sub New(ByVal aData() As Byte)
            Me.dwSize = GetUInt(aData, SizeOffset)
            Me.cntUsage = GetUInt(aData, UsageOffset)
            Me.th32ProcessID = GetUInt(aData, ProcessIDOffset)
            Me.th32DefaultHeapID = GetUInt(aData, DefaultHeapIDOffset)
            Me.th32ModuleID = GetUInt(aData, ModuleIDOffset)
            Me.cntThreads = GetUInt(aData, ThreadsOffset)
            Me.th32ParentProcessID = GetUInt(aData, ParentProcessIDOffset)
            ' The unsigned value is widened to Int64 before narrowing, so the Integer conversion
            ' works from a signed value rather than a UInt32.
            Me.pcPriClassBase = CType(Convert.ToInt64(GetUInt(aData, PriClassBaseOffset)), Integer)
            Me.dwFlags = GetUInt(aData, dwFlagsOffset)
            Me.szExeFile = GetString(aData, ExeFileOffset, MAX_PATH)
            Me.th32MemoryBase = GetUInt(aData, MemoryBaseOffset)
            Me.th32AccessKey = GetUInt(aData, AccessKeyOffset)
        End Sub

    End Class

    ''' <summary>
    ''' The instance fields and constructors are never reached from the shown code; all work happens
    ''' in the shared method.
    ''' </summary>
    Public Class CProcess

        Private m_strProcessName As String
        Private m_pHandle As IntPtr
        Private m_iBaseAddress As Integer
        Private m_iThreadCount As Integer 'Threads innerhalb des Prozess

        Private Sub New(ByVal ID As IntPtr, ByVal ProzName As String, ByVal ThreadAnzahl As Integer, ByVal BasisAdr As Integer)
            m_pHandle = ID
            m_strProcessName = ProzName
            m_iThreadCount = ThreadAnzahl
            m_iBaseAddress = BasisAdr
        End Sub

        Public Sub New()

        End Sub

        Public Shared Sub KillCALROZOInstances()

            ' The kill step runs only on platform 3, because OpenProcess, TerminateProcess and
            ' CloseHandle are imported from coredll.dll alone.
            If (Environment.OSVersion.Platform <> 3) Then

                Exit Sub

            End If

            ' Snapshot flag 2 asks for processes only; process id 0 is passed since process
            ' snapshots cover the whole system.
            Dim pSnapHandle As System.IntPtr = CreateToolhelp32Snapshot(Convert.ToUInt32(TH32CS_SNAPPROCESS), Convert.ToUInt32(0))

            ' A failed wrapper call returns IntPtr.Zero, which this test skips, along with
            ' negative handle values such as INVALID_HANDLE_VALUE (-1).
            If pSnapHandle.ToInt32 > 0 Then
                Try

                    Dim ProcEntry As PROCESSENTRY32 = New PROCESSENTRY32
                    ' The same buffer is reused for every entry; each native call overwrites it in
                    ' place and the loop decodes it afresh.
                    Dim peInfo As Byte() = ProcEntry.ToByteArray
                    Dim iResult As Integer = Process32First(pSnapHandle, peInfo)

                    ' The native calls return 1 while an entry was written; 0 from the end of the
                    ' list or from a swallowed exception stops the loop.
                    While iResult = 1

                        Dim peRead As PROCESSENTRY32 = New PROCESSENTRY32(peInfo)

                        ' szExeFile still holds the trailing NULs of the fixed buffer, so
                        ' StartsWith is used rather than an equality test. "vokplus.exe" does not
                        ' start with "calrozo.exe", so both names need their own check.
                        If peRead.szExeFile.ToLower.StartsWith("calrozo.exe") OrElse peRead.szExeFile.ToLower.StartsWith("vokplus.exe") Then
                            ' The process id from the decoded entry selects the target; a zero
                            ' handle means the open failed and the entry is left alone.
                            Dim phandle As IntPtr = OpenProcess(0, False, peRead.th32ProcessID)

                            ' An IntPtr-to-Integer result used as a condition compiles only
                            ' because Option Strict is Off; any nonzero handle counts as True.
                            If phandle.ToInt32 Then
                                TerminateProcess(phandle, IntPtr.Zero)
                                CloseHandle(phandle)
                            End If

                        End If

                        ' Advances the walk; without this call the loop would see the same entry
                        ' forever.
                        iResult = Process32Next(pSnapHandle, peInfo)
                    End While

                Catch ex As Exception
                End Try

                ' Runs after the Try block, so the snapshot is closed even when decoding or
                ' termination threw.
                CloseToolhelp32Snapshot(pSnapHandle)
            End If

        End Sub


    End Class

    ''' <summary>
    ''' Each Toolhelp function is imported twice under different managed names, and the wrappers
    ''' below pick one per platform.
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

    <DllImport("kernel32.dll", EntryPoint:="CloseToolhelp32Snapshot")> _
    Public Function Win32_CloseToolhelp32Snapshot(ByVal handle As IntPtr) As Integer
    End Function

    <DllImport("toolhelp.dll", EntryPoint:="Process32First")> _
    Public Function WinCE_Process32First(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="Process32First")> _
    Public Function Win32_Process32First(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer
    End Function
    <DllImport("coredll.dll")> _
    Public Function OpenProcess(ByVal dwDesiredAccess As Integer, _
                                ByVal bInheritHandle As Boolean, _
                                ByVal dwProcessId As UInt32) As IntPtr
    End Function

    <DllImportAttribute("CoreDll.dll")> _
    Public Function TerminateProcess(ByVal processIdOrHandle As IntPtr, _
                                    ByVal exitCode As IntPtr) As Integer
    End Function

    <DllImport("coredll.dll")> _
    Private Function CloseHandle(ByVal hObject As IntPtr) As Integer
    End Function

    <DllImport("toolhelp.dll", EntryPoint:="Process32Next")> _
    Public Function WinCe_Process32Next(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="Process32Next")> _
    Public Function Win32_Process32Next(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer
    End Function

    ''' <summary>
    ''' Returns IntPtr.Zero if the native call throws, since pRes keeps its default value.
    ''' </summary>
    Public Function CreateToolhelp32Snapshot(ByVal flags As UInt32, ByVal processid As UInt32) As IntPtr

        Dim pRes As IntPtr

        Try

            If Environment.OSVersion.Platform = 3 Then
                pRes = WinCE_CreateToolhelp32Snapshot(flags, processid)
                Return pRes
            End If

            pRes = Win32_CreateToolhelp32Snapshot(flags, processid)

        Catch
        End Try

        Return pRes
    End Function
    ''' <summary>
    ''' Mirrors the snapshot wrapper, yielding 0 when the call throws.
    ''' </summary>
    Public Function CloseToolhelp32Snapshot(ByVal handle As IntPtr) As Integer

        Dim iRes As Integer

        Try

            If Environment.OSVersion.Platform = 3 Then
                iRes = WinCE_CloseToolhelp32Snapshot(handle)
                Return iRes
            End If

            iRes = Win32_CloseToolhelp32Snapshot(handle)

        Catch

        End Try

        Return iRes
    End Function

    ''' <summary>
    ''' Yields 0 on any exception, which the caller treats the same as an empty process list.
    ''' </summary>
    Public Function Process32First(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer

        Dim hOK As Integer

        Try
            If System.Environment.OSVersion.Platform = 3 Then
                hOK = WinCE_Process32First(handle, pe)
                Return hOK
            End If

            hOK = Win32_Process32First(handle, pe)
        Catch

        End Try

        Return hOK
    End Function
    ''' <summary>
    ''' Same platform switch and zero-on-exception result as Process32First, so a failure here ends
    ''' the enumeration loop.
    ''' </summary>
    Public Function Process32Next(ByVal handle As IntPtr, ByVal pe As Byte()) As Integer

        Dim hOK As Integer

        Try
            If Environment.OSVersion.Platform = 3 Then
                hOK = WinCe_Process32Next(handle, pe)
                Return hOK
            End If
            hOK = Win32_Process32Next(handle, pe)
        Catch
        End Try

        Return hOK
    End Function
    ''' <summary>
    ''' Runs the termination once and returns; nothing is reported back to the caller.
    ''' </summary>
    Sub Main()

        CProcess.KillCALROZOInstances()
    End Sub

End Module
