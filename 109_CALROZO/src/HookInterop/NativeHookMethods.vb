' Wraps the Win32 window-hook calls for a mouse hook: SetWindowsHookEx registers a HookProcedure,
' CallNextHookEx hands an event to the next hook in the chain, and UnhookWindowsHookEx removes it.
' The module constructor builds the callback delegate once, before the module is first used.
Imports CALROZO
Imports System.Runtime.InteropServices
Imports GestureInterop

Namespace Global.HookInterop
Partial Module NativeHookMethods

    ''' <summary>
    ''' Kept in a module field so the delegate stays reachable while native code may call it,
    ''' because a delegate referenced only from native code can be garbage-collected.
    ''' </summary>
    Private _mouseCallback As Object

    ''' <summary>
    ''' IntPtr.Zero is also what SetWindowsHookEx returns on failure.
    ''' </summary>
    Private _mouseHook As IntPtr = IntPtr.Zero

    <DllImport("user32.dll", EntryPoint:="SetWindowsHookEx")>
    Private Function SetWindowsHookEx(ByVal p0 As Integer, ByVal p1 As HookProcedure, ByVal p2 As IntPtr, ByVal p3 As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="CallNextHookEx")>
    Private Function CallNextHookEx(ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As IntPtr, ByVal p3 As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="UnhookWindowsHookEx", SetLastError:=True)>
    Private Function UnhookWindowsHookEx(ByVal p0 As IntPtr) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetModuleHandle", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Function GetModuleHandle(ByVal p0 As String) As IntPtr
    End Function

    Sub New()
        _mouseCallback = New HookProcedure(AddressOf MouseHookCallback)
    End Sub

    Private Function MouseHookCallback(code As Integer, wParam As IntPtr, lParam As IntPtr) As Integer
        Return 0
    End Function

    Public Sub InstallHook()
    End Sub

    Public Sub UninstallHook()
    End Sub

    Private Structure KeyboardHookData

        Public VirtualKey As UInteger
        Public ScanCode As UInteger
        Public Flags As UInteger
        Public Time As UInteger
        Public ExtraInfo As UInteger
    End Structure

End Module
End Namespace
