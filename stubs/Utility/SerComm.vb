' Stand-in for Utility.SerComm of an outside library that is not to be had. The runtime (087 Cvkm)
' asks it for a check value of the device on the serial port. There is no such device here: no
' value comes back, so the runtime's check fails as it would without the device.
Namespace Utility
    Public Class SerComm
        Public Shared Function FlowSignal(ByVal Kennung As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
