' Sends one line of text to a serial port. The text goes through ModGlobal.Umlautewandeln and is
' encoded with Encoding.Default plus CR LF. It is written over a port opened at
' ProtokollierungBaudrate with 8N1 settings, then the port is closed. Any exception is logged
' through SysLog and not rethrown.
Imports System.Text
Imports System.IO.Ports

Friend Module ModSeriell

    Public Sub DruckeZeile(ByVal strline As String, ByVal Port As String)

        Try
            strline = ModGlobal.Umlautewandeln(strline)

            Dim ch() As Byte = Encoding.Default.GetBytes(strline & ControlChars.CrLf)
            Dim strport As String
            ' A name starting with "com", in any case, is used as given. Otherwise it is taken as
            ' a number, so "2" becomes "COM2:".
            If (LCase(Left(Port, 3)) = "com") Then
                strport = Port
            Else
                strport = ("COM" & Port & ":")
            End If

            Dim ccom As New SerialPort()
            ccom.PortName = strport
            ccom.BaudRate = ProtokollierungBaudrate
            ccom.BaudRate = ProtokollierungBaudrate
            ccom.Parity = Parity.None
            ccom.DataBits = 8
            ccom.StopBits = StopBits.One
            ccom.Open()
            ccom.Write(ch, 0, ch.Length)
            ccom.Close()
        Catch ex As Exception
            SysLog(98, "ERR PRINT:" & ex.ToString)
        End Try

    End Sub
End Module
