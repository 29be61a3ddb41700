''' <summary>
''' Sends text to a printer, choosing the transport from the port string: an IP address gets a raw
''' TCP connection on port 9100, a name starting with "LPT" goes to ModAPIWrapper.WriteRaw, and
''' anything else is opened as a file stream. On the socket and file paths the text is split on
''' carriage returns. Each non-empty line is written as UTF-8, one CR byte follows every line, and
''' one form feed byte ends the job. PrintText is the public entry point, and it logs failures
''' through SysLog instead of passing them to the caller.
''' </summary>
Module ModPrinting
    Private Sub PrintTextIP(ByVal textIn As String, ByVal strPort As String)
        Dim s As Net.Sockets.Socket
        Dim msg() As String
        Dim i, maxLen As Integer
        Dim ole(0) As Char


        ole(0) = CChar(vbCr)

        ' Splitting only on CR leaves any LF at the start of the next piece, so "A\r\nB" becomes
        ' "A" and "\nB" and the LF is still sent.
        msg = textIn.Split(ole)

        maxLen = 0
        For i = 0 To msg.Length - 1
            If msg(i).Length() > maxLen Then maxLen = msg(i).Length
        Next
        Dim buff(maxLen) As Byte


        Dim dta(maxLen) As Char

        Dim charCount, byteCount As Integer
        Dim enc As System.Text.Encoder = System.Text.Encoding.UTF8.GetEncoder

        Dim chars() As Char = vbFormFeed.ToCharArray
        Dim formfeed(2) As Byte

        ' Form feed and CR each encode to a single UTF-8 byte, so only byte 0 of formfeed and
        ' lineend is ever sent.
        enc.GetBytes(chars, 0, 1, formfeed, 0, True)

        chars = vbCr.ToCharArray
        Dim lineend(2) As Byte

        enc.GetBytes(chars, 0, 1, lineend, 0, True)

        s = Nothing
        Try
            s = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, _
                                       Net.Sockets.SocketType.Stream, _
                                       Net.Sockets.ProtocolType.IP)

            Dim ipAddress As System.Net.IPAddress = System.Net.IPAddress.Parse(strPort)

            Dim remoteEP As System.Net.IPEndPoint = New System.Net.IPEndPoint(ipAddress, 9100)
            s.Connect(remoteEP)


        For i = 0 To msg.Length - 1
                charCount = msg(i).Length
            If charCount > 0 Then
                dta = msg(i).ToCharArray
                byteCount = enc.GetByteCount(dta, 0, charCount, True)
                If byteCount > buff.Length Then ReDim buff(byteCount - 1)
                enc.GetBytes(dta, 0, charCount, buff, 0, True)
                s.Send(buff, 0, byteCount, Net.Sockets.SocketFlags.None)
            End If

                ' The CR is sent even for empty lines so that blank lines still advance the paper.
                s.Send(lineend, 0, 1, Net.Sockets.SocketFlags.None)

        Next
            s.Send(formfeed, 0, 1, Net.Sockets.SocketFlags.None)

        Finally
            s.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when IPAddress.Parse accepts the string without throwing.
    ''' </summary>
    Private Function IsIPAddress(ByVal strIn As String) As Boolean
        Dim bOK As Boolean = True
        Try
            Net.IPAddress.Parse(strIn)
        Catch
            bOK = False
        End Try
        Return bOK
    End Function
    Public Sub PrintText(ByVal textIn As String, ByVal strPort As String)
        Dim byteArray() As Byte

        Dim fs As IO.FileStream

        Try
            If IsIPAddress(strPort) = True Then
                PrintTextIP(textIn, strPort)
                Exit Sub
            End If

            If strPort.StartsWith("LPT") Then
                ModAPIWrapper.WriteRaw(strPort, textIn)
                Exit Sub
            End If

            ' Any port string beginning with "COM1:" is cut to exactly "COM1:" before it is
            ' opened.
            If strPort.StartsWith("COM1:") = True Then strPort = "COM1:"
            fs = New IO.FileStream(strPort, IO.FileMode.Create)

            If fs Is Nothing Then
                Throw New ApplicationException("Cannot open port " & strPort)
            End If

            Try
                Dim ole(0) As Char
                Dim msg() As String
                Dim i, maxLen As Integer
                Dim dta() As Char
                ole(0) = CChar(vbCr)

                msg = textIn.Split(ole)

                maxLen = 0
                For i = 0 To msg.Length - 1
                    If msg(i).Length > maxLen Then maxLen = msg(i).Length
                Next

                ReDim dta(maxLen)

                Dim enc As System.Text.Encoder = System.Text.Encoding.UTF8.GetEncoder
                Dim charCount, byteCount As Integer

                Dim chars() As Char = vbFormFeed.ToCharArray
                Dim formfeed(2) As Byte

                enc.GetBytes(chars, 0, 1, formfeed, 0, True)

                chars = vbCr.ToCharArray
                Dim lineend(2) As Byte

                enc.GetBytes(chars, 0, 1, lineend, 0, True)

                For i = 0 To msg.Length - 1
                    charCount = msg(i).Length
                    If charCount > 0 Then
                        dta = msg(i).ToCharArray
                        byteCount = enc.GetByteCount(dta, 0, dta.Length, True)
                        ' Unlike the socket path, this path allocates a new array sized exactly to
                        ' each line's byte count.
                        ReDim byteArray(byteCount - 1)
                        enc.GetBytes(dta, 0, charCount, byteArray, 0, True)
                        fs.Write(byteArray, 0, byteCount)
                    End If

                    fs.Write(lineend, 0, 1)
                Next

                fs.Write(formfeed, 0, 1)
            Catch ex As Exception
                Throw
            Finally
                fs.Close()
            End Try
        Catch ex As Exception
            ' Errors from every path, including socket connect failures in PrintTextIP, end here
            ' and are logged with code 98.
            SysLog(98, "ERR PRINT:" & ex.ToString)
        End Try

    End Sub
End Module
