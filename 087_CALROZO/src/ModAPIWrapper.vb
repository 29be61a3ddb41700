' Gives the program one set of window, input, time, memory, process, sound, printer and GDI calls
' that choose their implementation on every call. IsCE and IsWin32 read
' Environment.OSVersion.Platform each time. Each wrapper tries the Windows CE import first, then
' the Win32 import, then a .NET fallback. The fallbacks find the Form or Control behind a handle
' with Control.FromHandle, so they only reach windows of this process. The module constructor sets
' the HWND_ values that SetActiveWindowPos compares against. MemInfo feeds GlobalMemoryStatus,
' which GetAvailablePhysicalMemory turns into megabytes.
Imports System.Runtime.InteropServices

''' <summary>
''' Rest von ModAPIWrapper: die Aufrufe, die das Programm benutzt. Unter Windows CE gehen sie an die
''' WinCE_-Importe, unter Windows an die Win32_-Importe. Wo es keine Windows-DLLs gibt (Mono unter
''' Linux), tun die Fenster-, Maus-, Zeit- und Speicheraufrufe dasselbe mit .NET; die GDI-Aufrufe
''' bleiben dort ohne Wirkung und geben 0 zurück.
''' </summary>
Partial Module ModAPIWrapper

    ''' <summary>
    ''' Bit flags for the uFlags argument of SetActiveWindowPos; the .NET fallback tests exactly
    ''' these three bits.
    ''' </summary>
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_SHOWWINDOW As Integer = &H40

    ''' <summary>
    ''' Runs once before the first use of any member of the module, so the HWND_ handles and SRCCOPY
    ''' hold these values whenever a wrapper reads them.
    ''' </summary>
    Sub New()
        HWND_TOP = New IntPtr(0)
        HWND_BOTTOM = New IntPtr(1)
        HWND_TOPMOST = New IntPtr(-1)
        HWND_NOTOPMOST = New IntPtr(-2)
        SRCCOPY = &HCC0020
    End Sub

    Private Function IsCE() As Boolean
        ' Read on every call rather than cached. The wrappers test it before IsWin32, so on
        ' Windows CE the CE import is the one used.
        Return Environment.OSVersion.Platform = PlatformID.WinCE
    End Function

    Private Function IsWin32() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Win32NT OrElse Environment.OSVersion.Platform = PlatformID.Win32Windows
    End Function

#Region "Fenster"
    Public Function GetHwnd(ByVal form As Form) As IntPtr
        Return form.Handle
    End Function

    Public Function GetHwnd(ByVal control As Control) As IntPtr
        Return control.Handle
    End Function

    Public Function SetActiveWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
        If IsCE() Then Return WinCE_SetWindowPos(hWnd, hWndInsertAfter.ToInt32, X, Y, cx, cy, uFlags)
        If IsWin32() Then Return Win32_SetWindowPos(hWnd, hWndInsertAfter.ToInt32, X, Y, cx, cy, uFlags)
        ' On the fallback path only a Form of this process can be handled, so any other handle
        ' returns False.
        Dim f As Form = TryCast(Control.FromHandle(hWnd), Form)
        If f Is Nothing Then Return False
        ' hWndInsertAfter is matched against the four values set in the module constructor; any
        ' other handle leaves the z-order alone.
        If hWndInsertAfter = HWND_TOPMOST Then f.TopMost = True
        If hWndInsertAfter = HWND_NOTOPMOST Then f.TopMost = False
        If hWndInsertAfter = HWND_TOP Then f.BringToFront()
        ' A set bit means skip. For example, uFlags = SWP_NOSIZE Or SWP_SHOWWINDOW (&H41) moves
        ' the form to X, Y, keeps its size and shows it.
        If (uFlags And SWP_NOMOVE) = 0 Then f.Location = New Point(X, Y)
        If (uFlags And SWP_NOSIZE) = 0 Then f.Size = New Size(cx, cy)
        If (uFlags And SWP_SHOWWINDOW) <> 0 Then f.Show()
        Return True
    End Function

    Public Function ShowWindow(ByVal hWnd As IntPtr, ByVal cmdShow As Integer) As Boolean
        If IsCE() Then Return WinCE_ShowWindow(hWnd, cmdShow)
        If IsWin32() Then Return Win32_ShowWindow(hWnd, cmdShow)
        Dim c As Control = Control.FromHandle(hWnd)
        If c Is Nothing Then Return False
        ' Only zero hides; every other command value shows the control.
        c.Visible = (cmdShow <> 0)
        Return True
    End Function

    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        If IsCE() Then Return WinCE_SetForegroundWindow(hWnd)
        If IsWin32() Then Return Win32_SetForegroundWindow(hWnd)
        Dim f As Form = TryCast(Control.FromHandle(hWnd), Form)
        If f Is Nothing Then Return False
        f.Activate()
        Return True
    End Function

    Public Function SetActiveWindow(ByVal hWnd As Integer) As Boolean
        If IsCE() Then Return WinCE_SetActiveWindow(hWnd)
        If IsWin32() Then Return Win32_SetActiveWindow(hWnd)
        ' Off Windows the integer handle is widened to IntPtr and handled the same way as
        ' SetForegroundWindow.
        Return SetForegroundWindow(New IntPtr(hWnd))
    End Function

    Public Function GetForegroundWindow() As IntPtr
        If IsCE() Then Return WinCE_GetForegroundWindow()
        If IsWin32() Then Return Win32_GetForegroundWindow()
        ' With no active form in this process the result is IntPtr.Zero.
        If Form.ActiveForm Is Nothing Then Return IntPtr.Zero
        Return Form.ActiveForm.Handle
    End Function

    Public Function GetDesktopWindow() As IntPtr
        If IsCE() Then Return WinCE_GetDesktopWindow()
        If IsWin32() Then Return Win32_GetDesktopWindow()
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Taskleiste wieder einblenden (sie wird bei gesperrtem Windows-Menü ausgeblendet).
    ''' </summary>
    Public Sub TaskleisteAn()
        ' Without either Windows import there is no taskbar to look for, so nothing happens.
        If Not (IsCE() OrElse IsWin32()) Then Exit Sub
        Dim hTaskbar As IntPtr
        If IsCE() Then hTaskbar = WinCE_FindWindow("HHTaskBar", Nothing) Else hTaskbar = Win32_FindWindow("Shell_TrayWnd", Nothing)
        ' A missing taskbar window gives IntPtr.Zero and is skipped; otherwise ShowWindow is sent
        ' command 5.
        If hTaskbar <> IntPtr.Zero Then ShowWindow(hTaskbar, 5)
    End Sub

    ''' <summary>
    ''' Schickt Tastencodes (SendKeys-Schreibweise) an das Fenster hWnd, sonst an das Fenster der
    ''' Anwendung mit diesem Titel, sonst an das aktive Fenster.
    ''' </summary>
    Public Sub Sendkeys(ByVal hWnd As IntPtr, ByVal NameDerAnwendung As String, ByVal TastenCodes As String)
        ' The title is only looked up when no handle was given, a title is set and a Windows
        ' import exists. NameDerAnwendung must not be Nothing, because its Length is read first.
        If hWnd = IntPtr.Zero AndAlso NameDerAnwendung.Length > 0 AndAlso (IsCE() OrElse IsWin32()) Then
            If IsCE() Then hWnd = WinCE_FindWindow(Nothing, NameDerAnwendung) Else hWnd = Win32_FindWindow(Nothing, NameDerAnwendung)
        End If
        If hWnd <> IntPtr.Zero Then SetForegroundWindow(hWnd)
        ' SendWait goes to whichever window has focus, so if the lookup found nothing the keys
        ' still reach the active window.
        System.Windows.Forms.SendKeys.SendWait(TastenCodes)
    End Sub

    ''' <summary>
    ''' Text per WM_COPYDATA an ein anderes Programmfenster.
    ''' </summary>
    Public Function SendMessageData(ByVal hWnd As IntPtr, ByVal Daten As String) As Boolean
        If Not IsWin32() Then Return False
        Dim cds As COPYDATASTRUCT
        ' The trailing vbNullChar is part of the payload: "AB" becomes 3 bytes, and cbData is 3.
        Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(Daten & vbNullChar)
        Dim ptr As IntPtr = Marshal.AllocHGlobal(bytes.Length)
        Try
            Marshal.Copy(bytes, 0, ptr, bytes.Length)
            cds.dwData = 0
            cds.cbData = bytes.Length
            cds.lpData = ptr
            ' SendMessage blocks until the receiver has handled the message, which is why the
            ' buffer can be freed in Finally right after it.
            Return SendMessage(hWnd, &H4A, IntPtr.Zero, cds)
        Finally
            Marshal.FreeHGlobal(ptr)
        End Try
    End Function
#End Region

#Region "Maus und Tastatur"
    Public Function ShowCursor(ByVal cmdShow As Integer) As Boolean
        If IsCE() Then Return WinCE_ShowCursor(cmdShow)
        If IsWin32() Then Return Win32_ShowCursor(cmdShow)
        If cmdShow <> 0 Then Cursor.Show() Else Cursor.Hide()
        Return True
    End Function

    Public Function GetCursorPos(ByRef p As PointApi) As Integer
        If IsCE() Then Return WinCE_GetCursorPos(p)
        If IsWin32() Then Return Win32_GetCursorPos(p)
        p.x = Cursor.Position.X
        p.y = Cursor.Position.Y
        Return 1
    End Function

    Public Function SetCursorPos(ByVal x As Integer, ByVal y As Integer) As Integer
        If IsCE() Then Return WinCE_SetCursorPos(x, y)
        If IsWin32() Then Return Win32_SetCursorPos(x, y)
        Cursor.Position = New Point(x, y)
        Return 1
    End Function

    ''' <summary>
    ''' Bewegt die Maus um einen Punkt hin und zurück, damit das System die Bedienung bemerkt.
    ''' </summary>
    Public Sub MoveMouse_Emulation()
        Dim p As PointApi
        ' The return value is not checked; the two moves leave the pointer where it started.
        GetCursorPos(p)
        SetCursorPos(p.x + 1, p.y)
        SetCursorPos(p.x, p.y)
    End Sub

    ''' <summary>
    ''' Zustand einer Taste; für die Maustasten 1 (links), 2 (rechts) und 4 (Mitte) ist &H8000
    ''' gesetzt, solange sie gedrückt sind.
    ''' </summary>
    Public Function GetAsyncKeyState(ByVal vKey As Integer) As Short
        If IsCE() Then Return WINCE_GetAsyncKeyState(vKey)
        If IsWin32() Then Return WIN32_GetAsyncKeyState(vKey)
        Dim b As MouseButtons
        Select Case vKey
            Case 1 : b = MouseButtons.Left
            Case 2 : b = MouseButtons.Right
            Case 4 : b = MouseButtons.Middle
            ' Any other key code returns 0 off Windows, so keyboard keys never read as pressed
            ' there.
            Case Else : Return 0
        End Select
        ' &H8000S is the Short -32768, with only bit 15 set. Callers that test the sign and
        ' callers that test And &H8000 both see a pressed button.
        If (Control.MouseButtons And b) <> 0 Then Return &H8000S
        Return 0
    End Function

    Public Sub SystemIdleTimerReset()
        ' Does nothing except on Windows CE.
        If IsCE() Then WinCE_SystemIdleTimerReset()
    End Sub
#End Region

#Region "Zeit, Speicher, Prozesse"
    Public Sub GetSystemTime(ByRef st As SYSTEMTIME)
        If IsCE() Then WinCE_GetSystemTime(st) : Exit Sub
        If IsWin32() Then Win32_GetSystemTime(st) : Exit Sub
        ' The fallback fills the structure from Date.Now; wDayOfWeek counts from 0 for Sunday, as
        ' DayOfWeek does.
        Dim jetzt As Date = Date.Now
        st.wYear = CShort(jetzt.Year) : st.wMonth = CShort(jetzt.Month) : st.wDay = CShort(jetzt.Day)
        st.wDayOfWeek = CShort(jetzt.DayOfWeek)
        st.wHour = CShort(jetzt.Hour) : st.wMinute = CShort(jetzt.Minute) : st.wSecond = CShort(jetzt.Second)
        st.wMilliseconds = CShort(jetzt.Millisecond)
    End Sub

    ''' <summary>
    ''' Stellt die Uhr des Systems; ohne Windows-Aufruf geht das hier nicht (Rückgabe 0).
    ''' </summary>
    Public Function SetSystemTime(ByRef st As SYSTEMTIME) As Integer
        If IsCE() Then Return WinCE_SetSystemTime(st)
        If IsWin32() Then Return Win32_SetSystemTime(st)
        ' Off Windows the result is always 0, so callers can tell the clock was not set.
        Return 0
    End Function

    Public Sub GlobalMemoryStatus(ByRef ms As MEMORY_STATUS)
        If IsCE() Then GlobalMemoryStatus_WinCE(ms) : Exit Sub
        If IsWin32() Then GlobalMemoryStatus_Win32(ms) : Exit Sub
        Dim total As Long = MemInfo("MemTotal"), frei As Long = MemInfo("MemAvailable")
        ms.dwLength = 32
        ' Byte counts above UInteger.MaxValue are clamped, so 8589934592 bytes of memory are
        ' reported as 4294967295.
        ms.dwTotalPhys = CUInt(Math.Min(total, UInteger.MaxValue))
        ms.dwAvailPhys = CUInt(Math.Min(frei, UInteger.MaxValue))
        ' Integer percentage of used memory: MemTotal 4000000 kB with MemAvailable 1000000 kB
        ' gives 100 - 25 = 75. With a total of 0 the load keeps its previous value.
        If total > 0 Then ms.dwMemoryLoad = CUInt(100 - frei * 100 \ total)
    End Sub

    ''' <summary>
    ''' Freier Arbeitsspeicher in MB; Text gibt ihn zusätzlich lesbar zurück.
    ''' </summary>
    Public Function GetAvailablePhysicalMemory(ByRef Text As String) As Double
        Dim ms As MEMORY_STATUS
        Try
            GlobalMemoryStatus(ms)
            ' Converts bytes to MB at 1048576 bytes per MB: 536870912 free bytes give 512.
            Dim mb As Double = ms.dwAvailPhys / 1048576.0
            Text = Format(mb, "0") & " MB free, load " & ms.dwMemoryLoad.ToString & "%"
            Return mb
        Catch ex As Exception
            Text = ex.Message
            Return 0
        End Try
    End Function

    ' Eintrag aus /proc/meminfo in Bytes, 0 wenn es ihn nicht gibt
    Private Function MemInfo(ByVal Name As String) As Long
        Try
            For Each Zeile As String In IO.File.ReadAllLines("/proc/meminfo")
                ' Matches lines such as "MemTotal:       16384 kB". The text after the colon loses
                ' "kB", is trimmed and multiplied by 1024, giving 16777216.
                If Zeile.StartsWith(Name & ":") Then
                    Return CLng(Zeile.Substring(Name.Length + 1).Replace("kB", "").Trim) * 1024
                End If
            Next
        Catch ex As Exception
        End Try
        ' A missing file, a missing entry or a value that CLng cannot parse all end here with 0.
        Return 0
    End Function

    Public Function AllocMem(ByVal Bytes As Integer) As IntPtr
        ' The caller owns the block and must give it back with FreeMem.
        Return Marshal.AllocHGlobal(Bytes)
    End Function

    Public Sub FreeMem(ByVal ptr As IntPtr)
        Marshal.FreeHGlobal(ptr)
    End Sub

    ''' <summary>
    ''' Prüft, ob auf dem Laufwerk von Pfad noch MinFrei Bytes frei sind; sonst Systemprotokoll
    ''' mit Meldung und False.
    ''' </summary>
    Public Function CheckFreeSpace(ByVal Meldung As String, ByVal Pfad As String, ByVal MinFrei As Long) As Boolean
        Try
            ' GetFullPath resolves a relative Pfad against the current directory before the root
            ' is taken, so "data\x" on drive C gives "C:\".
            Dim root As String = IO.Path.GetPathRoot(IO.Path.GetFullPath(Pfad))
            Dim frei As Long = New IO.DriveInfo(root).AvailableFreeSpace
            ' Exactly MinFrei free bytes still passes.
            If frei >= MinFrei Then Return True
            SysLog(91, Meldung & " (" & frei.ToString & " bytes)")
            Return False
        Catch ex As Exception
            ' If the drive cannot be queried the check passes, so a failed query never blocks the
            ' caller.
            Return True
        End Try
    End Function

    Public Function GetCommandLineApi() As String
        Return Environment.CommandLine
    End Function

    Public Function ProzessStarten(ByVal Programm As String, ByVal Argumente As String) As Integer
        Try
            ' The result is the new process Id, or 0 on any exception; KillPID treats 0 as nothing
            ' to stop.
            Return Process.Start(Programm, Argumente).Id
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub KillPID(ByVal PID As Integer)
        Try
            ' A process that has already exited makes GetProcessById throw, and that exception is
            ' ignored.
            If PID <> 0 Then Process.GetProcessById(PID).Kill()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes one restart path per platform: KernelIoControl after SetCleanRebootFlag on CE,
    ''' ExitWindowsEx with flags 2 Or 4 on Win32, and GeraeteNeustart.Neustart otherwise.
    ''' </summary>
    Public Sub ReBoot()
        If IsCE() Then
            SetCleanRebootFlag()
            KernelIoControl(&H101003C, IntPtr.Zero, 0, Nothing, 0, 0)
        ElseIf IsWin32() Then
            Win32_ExitWindowsEx(2 Or 4, 0)
        Else
            GeraeteNeustart.Neustart()
        End If
    End Sub

    ''' <summary>
    ''' Spielt eine WAV-Datei; Flags wie PlaySound (&H20001 = Datei, asynchron).
    ''' </summary>
    Public Function PlaySound(ByVal Datei As String, ByVal Flags As Integer) As Integer
        If IsCE() Then Return WinCE_PlaySound(Datei, IntPtr.Zero, Flags)
        If IsWin32() Then Return Win32_PlaySound(Datei, IntPtr.Zero, Flags)
        ' The fallback ignores Flags and plays the file once. Any exception from the player
        ' returns 0.
        Try
            Dim p As New System.Media.SoundPlayer(Datei)
            p.Play()
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Schreibt Text unverändert auf einen Druckerport (LPTn; unter Linux /dev/lp(n-1)).
    ''' </summary>
    Public Sub WriteRaw(ByVal Port As String, ByVal Text As String)
        ' Text is turned into bytes with Encoding.Default before either branch, on every platform.
        Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(Text)
        If IsCE() OrElse IsWin32() Then
            Dim h As IntPtr
            If IsCE() Then
                ' OPEN_EXISTING opens the port only if the device exists; no new file is created.
                h = WinCE_CreateFile(Port, EFileAccess.GENERIC_WRITE, 0, IntPtr.Zero, ECreationDisposition.OPEN_EXISTING, 0, IntPtr.Zero)
            Else
                h = Win32_CreateFile(Port, EFileAccess.GENERIC_WRITE, 0, IntPtr.Zero, ECreationDisposition.OPEN_EXISTING, 0, IntPtr.Zero)
            End If
            Dim n As Integer
            If IsCE() Then
                WinCE_WriteFile(h, bytes, bytes.Length, n, IntPtr.Zero) : WinCE_CloseFile(h)
            Else
                Win32_WriteFile(h, bytes, bytes.Length, n, IntPtr.Zero) : Win32_CloseFile(h)
            End If
        Else
            Dim Geraet As String = Port.TrimEnd(":"c)
            ' "LPT1:" loses the colon, becomes "LPT1" and maps to "/dev/lp0". A name without LPT,
            ' such as a path, is used unchanged.
            If Geraet.ToUpper.StartsWith("LPT") Then Geraet = "/dev/lp" & (CInt(Geraet.Substring(3)) - 1).ToString
            ' Append adds to an existing file and creates the file if it is missing.
            Using fs As New IO.FileStream(Geraet, IO.FileMode.Append, IO.FileAccess.Write)
                fs.Write(bytes, 0, bytes.Length)
            End Using
        End If
    End Sub
#End Region

#Region "Bildschirm, Zwischenablage"
    ''' <summary>
    ''' Every path returns the colour in the Windows 0x00BBGGRR layout, unlike GetColor_at, which
    ''' returns ARGB.
    ''' </summary>
    Public Function GetSysColor(ByVal nIndex As Integer) As Integer
        If IsCE() Then Return WinCE_GetSysColor(nIndex)
        If IsWin32() Then Return Win32_GetSysColor(nIndex)
        ' OLE-Farbe mit gesetztem Bit 31 ist die Systemfarbe mit diesem Index
        Return ColorTranslator.ToWin32(ColorTranslator.FromOle(&H80000000 Or nIndex))
    End Function

    ''' <summary>
    ''' Farbe des Bildschirmpunkts x, y als ARGB-Wert.
    ''' </summary>
    Public Function GetColor_at(ByVal x As Integer, ByVal y As Integer) As Integer
        ' Copies a single screen pixel into a 1 x 1 bitmap. GetPixel runs after the Graphics is
        ' disposed, so the copy is finished by then.
        Using bmp As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(x, y, 0, 0, New Size(1, 1))
            End Using
            ' ToArgb puts alpha in the top byte, so opaque red is &HFFFF0000.
            Return bmp.GetPixel(0, 0).ToArgb
        End Using
    End Function

    Public Function GetClipboardText() As String
        ' Clipboard calls need a single-threaded apartment thread, such as the UI thread; from a
        ' pool thread they throw.
        Return Clipboard.GetText()
    End Function

    Public Sub SetClipboardText(ByVal Text As String)
        Clipboard.SetText(Text)
    End Sub
#End Region

#Region "GDI"
    ''' <summary>
    ''' The GDI wrappers from here on have no .NET fallback. Off Windows they draw nothing and
    ''' return IntPtr.Zero, 0 or False, which a caller sees as failure.
    ''' </summary>
    Public Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
        If IsCE() Then Return WinCE_SelectObject(hDC, hObject)
        If IsWin32() Then Return Win32_SelectObject(hDC, hObject)
        Return IntPtr.Zero
    End Function

    Public Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
        If IsCE() Then Return WinCE_DeleteObject(hObject)
        If IsWin32() Then Return Win32_DeleteObject(hObject)
        Return IntPtr.Zero
    End Function

    Public Function TextOut(ByVal hDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal lprc As RECT1, ByVal lpString As String, ByVal cbCount As Integer) As IntPtr
        ' lprc is not passed on. The call always uses options 0 and no clipping rectangle, and
        ' cbCount limits how much of lpString is drawn.
        If IsCE() Then Return WinCE_TextOut(hDC, X, Y, 0, IntPtr.Zero, lpString, cbCount, IntPtr.Zero)
        If IsWin32() Then Return Win32_TextOut(hDC, X, Y, 0, IntPtr.Zero, lpString, cbCount, IntPtr.Zero)
        Return IntPtr.Zero
    End Function

    Public Function SetBkMode(ByVal hDC As IntPtr, ByVal iBkMode As Integer) As Integer
        If IsCE() Then Return WinCE_SetBkMode(hDC, iBkMode)
        If IsWin32() Then Return Win32_SetBkMode(hDC, iBkMode)
        Return 0
    End Function

    Public Function SetTextColor(ByVal hDC As IntPtr, ByVal Color As Integer) As Integer
        If IsCE() Then Return WinCE_SetTextColor(hDC, Color)
        If IsWin32() Then Return Win32_SetTextColor(hDC, Color)
        Return 0
    End Function

    Public Function SetBkColor(ByVal hDC As IntPtr, ByVal Color As Integer) As Integer
        If IsCE() Then Return WinCE_SetBkColor(hDC, Color)
        If IsWin32() Then Return Win32_SetBkColor(hDC, Color)
        Return 0
    End Function

    Public Function SetROP2(ByVal hDC As IntPtr, ByVal nDrawMode As Integer) As Integer
        If IsCE() Then Return WinCE_SetROP2(hDC, nDrawMode)
        If IsWin32() Then Return Win32_SetROP2(hDC, nDrawMode)
        Return 0
    End Function

    Public Function IntRectangle(ByVal hDC As IntPtr, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
        If IsCE() Then Return WinCE_IntRectangle(hDC, x1, y1, x2, y2)
        If IsWin32() Then Return Win32_IntRectangle(hDC, x1, y1, x2, y2)
        Return 0
    End Function

    Public Function GetStockObject(ByVal nIndex As Integer) As IntPtr
        If IsCE() Then Return WinCE_GetStockObject(nIndex)
        If IsWin32() Then Return Win32_GetStockObject(nIndex)
        Return IntPtr.Zero
    End Function

    Public Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
        If IsCE() Then Return WinCE_GetDeviceCaps(hDC, nIndex)
        If IsWin32() Then Return Win32_GetDeviceCaps(hDC, nIndex)
        Return 0
    End Function

    Public Function GetDCEx(ByVal hWnd As IntPtr, ByVal hrgnClip As IntPtr, ByVal flags As Integer) As IntPtr
        If IsCE() Then Return WinCE_GetDCEx(hWnd, hrgnClip, flags)
        If IsWin32() Then Return Win32_GetDCEx(hWnd, hrgnClip, flags)
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Each device context obtained from GetDCEx has to be returned through ReleaseDC.
    ''' </summary>
    Public Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Boolean
        If IsCE() Then Return WinCE_ReleaseDC(hWnd, hDC)
        If IsWin32() Then Return Win32_ReleaseDC(hWnd, hDC)
        Return False
    End Function

    ''' <summary>
    ''' Handles from CreatePen and CreateFontIndirect are GDI objects. The caller frees them with
    ''' DeleteObject once they are no longer selected.
    ''' </summary>
    Public Function CreatePen(ByVal nStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
        If IsCE() Then Return WinCE_CreatePen(nStyle, nWidth, crColor)
        If IsWin32() Then Return Win32_CreatePen(nStyle, nWidth, crColor)
        Return IntPtr.Zero
    End Function

    Public Function CreateFontIndirect(ByVal lplf As IntPtr) As IntPtr
        If IsCE() Then Return WinCE_CreateFontIndirect(lplf)
        If IsWin32() Then Return Win32_CreateFontIndirect(lplf)
        Return IntPtr.Zero
    End Function
#End Region

End Module
