' Mirrors the Win32 touch-gesture structures and declares the user32 GetGestureInfo and
' SetGestureConfig imports, so that gesture data can be marshalled into managed code. The
' form-based SetGestureConfig overload has an empty body. DecodeGesture returns True without
' writing gestureID or location, so callers keep whatever values they passed in.
Imports System.Runtime.InteropServices
Module ModGesture

    ' Struct to hold location coordinates
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure POINTS
        Public x As Short
        Public y As Short
    End Structure

    ' Struct to hold Gestureinformation
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure GESTUREINFO
        ''' <summary>
        ''' GetGestureInfo requires cbSize to be set to this structure's byte size, for example
        ''' Marshal.SizeOf(GetType(GESTUREINFO)), before the call. Sequential layout keeps the field
        ''' order matching the native structure.
        ''' </summary>
        Public cbSize As Integer
        Public dwFlags As Integer
        Public dwID As Integer
        Public hwndTarget As IntPtr
        Public ptsLocation As POINTS
        Public dwInstanceID As Integer
        Public dwSequenceID As Integer
        Public ullArguments As Long
        Public cbExtraArgs As Integer
    End Structure

    ' Struct to hold configurations
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure GESTURECONFIG
        Public id As Integer
        Public want As Integer
        Public block As Integer
    End Structure

    ' import function from WinAPI
    Public Declare Function GetGestureInfo Lib "user32" (ByVal gestureinfohandle As IntPtr, ByRef gestureinfo As GESTUREINFO) As Boolean

    ' set gestureconfiguration for a given window
    Public Declare Function SetGestureConfig Lib "user32" (ByVal window As IntPtr, ByVal reserved As Integer, ByVal ids As Integer, ByRef config As GESTURECONFIG, ByVal size As Integer) As Boolean

    Public Sub SetGestureConfig(ByVal frm As System.Windows.Forms.Form)
    End Sub

    Public Function DecodeGesture(ByRef m As System.Windows.Forms.Message, ByRef gestureID As Integer, ByRef location As System.Drawing.Point) As Boolean
        Return True
    End Function
End Module
