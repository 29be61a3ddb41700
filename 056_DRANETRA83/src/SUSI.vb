' Declares the SUSI.DLL entry points as platform-invoke functions. Each body is empty because the
' call is forwarded to the native library, which must be loadable when the first function is
' called, or a DllNotFoundException is thrown.
Option Explicit On 


Imports System.Runtime.InteropServices


Friend Module SUSI

#Region "SUSI Function"

    ''' <summary>
    ''' Boolean results are marshalled by default as a 4-byte Win32 BOOL, where nonzero means True.
    ''' </summary>
    <DllImport("SUSI.DLL")> Public Function SusiDllInit() As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiDllUnInit() As Boolean

    End Function

    ''' <summary>
    ''' Returns an Integer code instead of a Boolean. DRANETRA_Type reads -1, 0 and 1 as query
    ''' failed, no LED support, and available.
    ''' </summary>
    <DllImport("SUSI.DLL")> Public Function SusiLEDAvailable() As Integer

    End Function

    ''' <summary>
    ''' ByRef parameters are passed as pointers that the library fills with the result.
    ''' </summary>
    <DllImport("SUSI.DLL")> Public Function SusiLEDGetQuantity(ByRef quantity As Integer) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiLEDSetSingle(ByVal dwIndex As Integer, ByVal dwData As Integer) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiLEDGetSingle(ByVal dwIndex As Integer, ByRef dwData As Integer) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiLEDSetAll(ByVal dwData As Integer) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiLEDGetAll(ByRef dwData As Integer) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCAvailable() As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCGetBrightRange(ByRef minimum As Byte, ByRef maximum As Byte, ByRef stepping As Byte) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCGetBright(ByRef brightness As Byte) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCSetBright(ByVal brightness As Byte) As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCScreenOn() As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiVCScreenOff() As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiCoreSoftReset() As Boolean

    End Function

    <DllImport("SUSI.DLL")> Public Function SusiCoreHardReset() As Boolean

    End Function
#End Region

End Module
