Imports CALROZO
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices

Namespace Global.Terminal.Sessions
Partial Friend Module SessionInterop
	Friend Structure ClientInfo
		Public ProcessId As Integer
		Public WindowStation As String
		Public DomainName As String
		Public ClientName As String
		Public ClientAddress As String
		Public ClientDirectory As String
	End Structure

	''' <summary>
	''' Sequential layout: field order and types must match the native session record read from the
	''' enumeration buffer, or marshaling misreads every field after the change.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
	Private Structure WtsSessionInfo
		Public SessionId As Integer
		Public UserName As String
		Public Summary As SessionSummary
	End Structure
	''' <summary>
	''' Values follow the Windows connect-state numbering; renumbering breaks mapping of returned
	''' states.
	''' </summary>
	Friend Enum SessionSummary
		WTSActive = &H0
		WTSConnected = &H1
		WTSConnectQuery = &H2
		WTSShadow = &H3
		WTSDisconnected = &H4
		WTSIdle = &H5
		WTSListen = &H6
		WTSReset = &H7
		WTSDown = &H8
		WTSInit = &H9
	End Enum
	Private Declare Function WTSQuerySessionInformation Lib "WtsApi32.dll" Alias "WTSQuerySessionInformationW" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByRef p3 As String, ByRef p4 As Integer) As Boolean
	''' <summary>
	''' This overload returns a native buffer that must be released with WTSFreeMemory.
	''' </summary>
	Private Declare Function WTSQuerySessionInformation Lib "WtsApi32.dll" Alias "WTSQuerySessionInformationW" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByRef p3 As IntPtr, ByRef p4 As Integer) As Boolean
	Private Declare Function GetCurrentProcessId Lib "kernel32.dll" Alias "GetCurrentProcessId" () As Integer
	Private Declare Function ProcessIdToSessionId Lib "kernel32.dll" Alias "ProcessIdToSessionId" (p0 As Integer, ByRef p1 As Integer) As Boolean
    Private Declare Function WTSGetActiveConsoleSessionId Lib "kernel32.dll" Alias "WTSGetActiveConsoleSessionId" () As Integer

    ''' <summary>
    ''' Nonzero return means success; p3 then holds p4 records that must be freed with
    ''' WTSFreeMemory.
    ''' </summary>
    <DllImport("WtsApi32.dll", EntryPoint:="WTSEnumerateSessions", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall, BestFitMapping:=True, ThrowOnUnmappableChar:=True)>
    Private Function WTSEnumerateSessions(ByVal p0 As IntPtr, <MarshalAs(UnmanagedType.U4)> ByVal p1 As Integer, <MarshalAs(UnmanagedType.U4)> ByVal p2 As Integer, ByRef p3 As IntPtr, <MarshalAs(UnmanagedType.U4)> ByRef p4 As Integer) As Integer
    End Function
    <DllImport("WtsApi32.dll", EntryPoint:="WTSFreeMemory")>
    Private Sub WTSFreeMemory(ByVal p0 As IntPtr)
    End Sub
    Private Declare Auto Function WTSOpenServer Lib "WtsApi32.dll" Alias "WTSOpenServer" (ByVal p0 As String) As IntPtr
    Private Declare Auto Sub WTSCloseServer Lib "WtsApi32.dll" Alias "WTSCloseServer" (ByVal p0 As IntPtr)
	Private Structure FixedByteBlock
		Public Length As Integer
        ''' <summary>
        ''' Marshals as exactly 20 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public Data() As Byte
	End Structure

	Friend Structure ProfileRecord
		Public IsConnected As Boolean
		Public HomeDirectory As String
		Public ProfilePath As String
		Public LogonServer As String
		Public DisplayName As String
		Public ProtocolType As Integer
		Public Payload() As Byte
    End Structure

    Private sessionList As Object
    Private selectedIndex As Integer
    Private sessionCounter As Integer
    Private isRemoteSession As Boolean

    ''' <summary>
    ''' Runs once, before first use of the module. InitializeSessions must run before
    ''' HasActiveSession.
    ''' </summary>
    Sub New()
        InitializeSessions()
        Dim serverOpened As Boolean = TryOpenServerHandle()
        ' With an active session, sessionList keeps whatever the earlier steps set.
        If Not HasActiveSession() Then
            sessionList = New ArrayList()
        End If
        selectedIndex = 0
        sessionCounter = 0
        isRemoteSession = False
    End Sub
End Module
End Namespace
