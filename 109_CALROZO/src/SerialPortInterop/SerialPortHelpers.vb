' Groups helpers for configuring, opening, reading, writing and closing serial ports with
' System.IO.Ports types, taking ports, buffers and messages as Object. Every method either returns
' a fixed value (Nothing, 0 or True) or does nothing, and none of them creates or touches a
' SerialPort.
Imports CALROZO
Imports System.IO.Ports
Imports System.Threading
Imports System.Security.Permissions

Namespace Global.SerialPortInterop
Module SerialPortHelpers

    Public Sub SendSerialMessage(ByVal port As Object, ByVal message As Object)
    End Sub

    Friend Function GetSerialPort(ByVal portName As Object) As Object
        Return Nothing
    End Function

    Friend Function CreateSerialPort() As Object
        Return Nothing
    End Function

    Friend Function ReadSerialData(ByVal port As Object, ByVal buffer As Object) As Object
        Return Nothing
    End Function

    Friend Function ResolveSerialPort(ByVal port As Object, ByVal portName As Object) As Object
        Return Nothing
    End Function

    Friend Function GetSerialTimeout(ByVal port As Object, ByVal timeout As Integer) As Object
        Return Nothing
    End Function

    Friend Function GetSerialStream(ByVal port As Object) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 for any data and ignores flush, so a caller counting written bytes sees none.
    ''' </summary>
    Friend Function WriteSerialBytes(ByVal port As Object, ByVal data As Object, ByVal flush As Boolean) As Integer
        Return 0
    End Function

    Friend Function ReadSerialBytes(ByVal port As Object, ByVal buffer As Object, ByVal count As Object) As Object
        Return Nothing
    End Function

    Friend Sub SetSerialTimeout(ByVal port As Object, ByVal timeout As Integer)
    End Sub

    ''' <summary>
    ''' Ignores both arguments, so the port's parity stays as it was; the data-bits and stop-bits
    ''' setters below behave the same way.
    ''' </summary>
    Friend Sub SetSerialParity(ByVal port As Object, ByVal portParity As Parity)
    End Sub

    Friend Sub SetSerialDataBits(ByVal port As Object, ByVal dataBits As Integer)
    End Sub

    Friend Sub SetSerialStopBits(ByVal port As Object, ByVal portStopBits As StopBits)
    End Sub

    Friend Sub OpenSerial(ByVal port As Object)
    End Sub

    Friend Sub WriteSerialBuffer(ByVal port As Object, ByVal buffer As Object, ByVal offset As Integer, ByVal count As Integer)
    End Sub

    Friend Sub CloseSerialPort(ByVal port As Object)
    End Sub

    Friend Sub DisposeSerialPort(ByVal port As Object)
    End Sub

    Friend Sub ClearSerialBuffers()
    End Sub

    ''' <summary>
    ''' Takes no port and returns True; IsSerialReady below does the same.
    ''' </summary>
    Friend Function IsSerialOpen() As Boolean
        Return True
    End Function

    Friend Function IsSerialReady() As Boolean
        Return True
    End Function

End Module
End Namespace
