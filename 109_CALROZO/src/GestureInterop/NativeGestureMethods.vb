' Declares the user32 gesture calls and the structures they marshal: SetGestureConfig tells a
' window which gestures to send or block, and GetGestureInfo fills a GestureInfo for a received
' gesture message.
Imports CALROZO
Namespace Global.GestureInterop
Module NativeGestureMethods
    ''' <summary>
    ''' With SetLastError, a False result can be explained through Marshal.GetLastWin32Error.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="GetGestureInfo", SetLastError:=True)>
    Public Function GetGestureInfo(ByVal p0 As System.IntPtr, ByRef p1 As GestureInfo) As Boolean
    End Function

    ''' <summary>
    ''' p1 is the native reserved argument, p2 the number of configurations passed, and p4 the byte
    ''' size of one NativeGestureConfig.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="SetGestureConfig", SetLastError:=True)>
    Public Function SetGestureConfig(ByVal p0 As System.IntPtr, ByVal p1 As Integer,
                            ByVal p2 As Integer, ByRef p3 As NativeGestureConfig,
                            ByVal p4 As Integer) As Boolean
    End Function

    Public Sub ProcessNotification(ByVal notification As Object)
    End Sub

    Public Function FilterMessage(ByRef m As Message, ByRef gestureId As Integer, ByRef location As Point) As Boolean
        Return True
    End Function

    Public Structure GestureInfo
        ''' <summary>
        ''' Must hold the structure's byte size before GetGestureInfo is called.
        ''' </summary>
        Public Size As Integer
        Public Flags As Integer
        Public Id As Integer
        Public TargetWindow As System.IntPtr
        Public Location As GesturePoint
        Public InstanceId As Integer
        Public SequenceId As Integer
        Public Arguments As Long
        Public ExtraArgsSize As Integer
    End Structure

    Public Structure GesturePoint
        Public X As Short
        Public Y As Short
    End Structure

    Public Structure NativeGestureConfig
        Public Id As Integer
        Public WantFlags As Integer
        Public BlockFlags As Integer
    End Structure

End Module
End Namespace
