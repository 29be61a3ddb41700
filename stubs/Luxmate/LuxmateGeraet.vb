' Stand-in for the LUXMATE lighting BMS line master (no device here) that 040_MELLADEX's EXE half talks to over
' TCP port 6850: telegrams framed STX ... ETX. For the driver tests, as the responder of a loopback TCP device
' (tests/Drivers.Tests TcpGeraet).

''' <summary>
''' Answers "LMSTAT?" with READY, or with NAK12! while the line bus has a fault; other telegrams get an ACK.
''' </summary>
Public Class LuxmateGeraet
    Public BusFehler As Boolean = False

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim Ende As Integer = p.IndexOf(3)
        If Ende < 0 Then Return Nothing
        Dim Telegramm As String = System.Text.Encoding.ASCII.GetString(p.ToArray(), 0, Ende).TrimStart(ChrW(2))
        p.RemoveRange(0, Ende + 1)
        If Telegramm = "LMSTAT?" Then Return System.Text.Encoding.ASCII.GetBytes(ChrW(2) & If(BusFehler, "NAK12!", "READY") & ChrW(3))
        Return New Byte() {6}
    End Function
End Class
