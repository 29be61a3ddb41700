' Declares Win32 entry points for registering a window class and for creating and destroying a
' window, along with a window procedure and the fields they would use. Within this module nothing
' calls those entry points: WindowProc answers 0 to every message, and MakeVBWindow and
' DestroyVBWindow have empty bodies.
Option Explicit On 


Imports System.Runtime.InteropServices

Module ModCALROZOWnd

    Private hWndVBWindow As IntPtr = IntPtr.Zero
    Private ptr As Int64 = 0
    Private ClassName = "VBClass1"
    Private Caption = "VB Class"

    'Create a WNDCLASSEX structure
    Private wc As WNDCLASSEX = New WNDCLASSEX
    ''' <summary>
    ''' The module field keeps the delegate alive, so unmanaged code never holds a function pointer
    ''' to a collected delegate.
    ''' </summary>
    Private proc = New WndProcDelegate(AddressOf WindowProc)

    Public Delegate Function WndProcDelegate(ByVal hWnd As Int32, ByVal Msg As Int32, _
     ByVal wParam As Int32, ByVal lParam As Int32) As Integer

    Public Declare Function Win32_DefWindowProc Lib "user32.dll" _
   Alias "DefWindowProc" (ByVal hWnd As Int32, ByVal Msg As Int32, _
   ByVal wParam As Int32, ByVal lParam As Int32) As IntPtr
    ''' <summary>
    ''' Field order must match the native WNDCLASSEX, because RegisterClassEx reads it by position,
    ''' and cbSize must hold the marshalled size before that call.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure WNDCLASSEX
        Dim cbSize As Int32
        Dim style As Int32
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.FunctionPtr)> _
        Dim lpfnWndProc As WndProcDelegate
        Dim cbClsExtra As Int32
        Dim cbWndExtra As Int32
        Dim hInstance As Int32
        Dim hIcon As Int32
        Dim hCursor As Int32
        Dim hbrBackground As Int32
        Dim lpszMenuName As String
        Dim lpszClassName As String
        Dim hIconSm As Int32
    End Structure
    Public Declare Function Win32_RegisterClass Lib "user32.dll" _
   Alias "RegisterClassEx" (ByRef wc As WNDCLASSEX) As Int32
    Public Declare Function CreateWindowEx Lib "user32.dll" _
    (ByVal dwExStyle As Int32, ByVal lpClassName As String, _
    ByVal lpWindowName As String, ByVal dwStyle As Int32, _
    ByVal x As Int32, ByVal y As Int32, ByVal nWidth As Int32, _
    ByVal nHeight As Int32, ByVal hwndParent As Int32, _
    ByVal hMenu As Int32, ByVal hInstance As Int32, _
    ByVal lpParam As Int32) As IntPtr
    Public Declare Function Win32_DestroyWindow Lib "user32.dll" _
    Alias "DestroyWindow" (ByVal hwnd As IntPtr) As IntPtr


    ''' <summary>
    ''' Returns 0 for every message and never passes one on to Win32_DefWindowProc.
    ''' </summary>
    Public Function WindowProc(ByVal hWnd As Int32, ByVal Msg As Int32, _
     ByVal wParam As Int32, ByVal lParam As Int32) As Integer
        Return 0
    End Function

    Public Sub MakeVBWindow()


    End Sub

    Public Sub DestroyVBWindow()

    End Sub

End Module
