Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Module fields are shared, so every DRANETRA_Type instance in the process uses this one window handle
''' and window class.
''' </summary>
Module ModCALROZOWnd

    ' Structure holds information about a window class.
    Public Structure WNDCLASSEX
        Dim cbSize As Integer ' Size of structure, in bytes.
        Dim style As Integer ' Class style.
        ''' <summary>
        ''' Marshals the delegate as a native function pointer for RegisterClassEx.
        ''' </summary>
        <MarshalAs(UnmanagedType.FunctionPtr)> _
        Dim lpfnWndProc As WndProcDelegate ' Window procedure.
        Dim cbClsExtra As Integer ' Extra bytes to follow the structure.
        Dim cbWndExtra As Integer ' Extra bytes to follow an instance.
        ''' <summary>
        ''' Handle and pointer fields are 32-bit Integers, so this layout matches only a 32-bit
        ''' process.
        ''' </summary>
        Dim hInstance As Integer ' Instance that contains the window procedure.
        Dim hIcon As Integer ' Class icon.
        Dim hCursor As Integer ' Class cursor.
        Dim hbrBackground As Integer ' Class background brush.
        Dim lpszMenuName As String ' Menu resource name.
        Dim lpszClassName As String ' Pointer to a null-termated string or is an atom.
        Dim hIconSm As Integer ' Handle to a small icon.
    End Structure

    ' Window procedure prototype.
    Public Delegate Function WndProcDelegate(ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ' Default window procedure.
    <DllImport("user32.dll", EntryPoint:="DefWindowProc")> _
    Public Function Win32_DefWindowProc(ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    End Function

    ' registers a window class for subsequent use in calls to the CreateWindow or CreateWindowEx functio
    <DllImport("user32.dll", EntryPoint:="RegisterClassEx")> _
    Public Function Win32_RegisterClass(ByRef wc As WNDCLASSEX) As Integer
    End Function

    ' Creates an overlapped, pop-up, or child window with an extended window style; otherwise, this function is identical to CreateWindow.
    <DllImport("user32.dll", EntryPoint:="CreateWindowEx")> _
    Public Function CreateWindowEx( _
    ByVal dwExStyle As Integer, _
    ByVal lpClassName As String, _
    ByVal lpWindowName As String, _
    ByVal dwStyle As Integer, _
    ByVal x As Integer, _
    ByVal y As Integer, _
    ByVal nWidth As Integer, _
    ByVal nHeight As Integer, _
    ByVal hwndParent As Integer, _
    ByVal hMenu As Integer, _
    ByVal hInstance As Integer, _
    ByVal lpParam As Integer _
    ) As IntPtr
    End Function

    ' Destroys the specified window.
    <DllImport("user32.dll", EntryPoint:="DestroyWindow")> _
    Public Function Win32_DestroyWindow(ByVal hwnd As IntPtr) As IntPtr
    End Function


    Dim hWnd As IntPtr = IntPtr.Zero
    Dim ptr As Integer = 0
    Dim ClassName As String = "ThunderRT5Main"
    Dim Caption As String = "ViVOKPRO"
    Dim wc As WNDCLASSEX

    ''' <summary>
    ''' Held in a module field so the delegate is not garbage collected while Windows still calls
    ''' through the pointer it was given.
    ''' </summary>
    Dim proc As WndProcDelegate = AddressOf WindowProc

    ''' <summary>
    ''' The window has no behaviour of its own; every message goes to DefWindowProc.
    ''' </summary>
    Public Function WindowProc(ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        WindowProc = Win32_DefWindowProc(hWnd, Msg, wParam, lParam).ToInt32
    End Function

    Public Sub MakeVBWindow()

        ' RegisterClassEx rejects the structure unless cbSize equals its marshaled size.
        wc.cbSize = Marshal.SizeOf(wc)
        wc.style = 3
        wc.lpfnWndProc = proc
        wc.cbClsExtra = 0
        wc.cbWndExtra = 0
        wc.hInstance = 0
        wc.hIcon = 0
        wc.hCursor = 0
        wc.hbrBackground = 0
        wc.lpszMenuName = Nothing
        wc.lpszClassName = ClassName
        wc.hIconSm = 0
        ' ptr receives the class atom, or 0 if registration fails. This happens, for example, when
        ' the class name is already registered by an earlier call.
        ptr = Win32_RegisterClass(wc) ' Call Native function to register class

        ' Parent 0 makes this a top-level window. Without a visible style bit it is created
        ' hidden, 100 by 60.
        hWnd = CreateWindowEx(0, ClassName, Caption, 0, 0, 0, 100, 60, 0, 0, 0, 0) ' Call Native function to create Window

    End Sub

    '"Falls alle Stricke reißen" soll das Fenster wieder beendet werden
    Public Sub DestroyVBWindow()
        ' hWnd stays Zero if no window was created, so nothing is destroyed in that case.
        If hWnd.ToInt32 > 0 Then
            Dim lngDummy As IntPtr = Win32_DestroyWindow(hWnd)
        End If
    End Sub

End Module
