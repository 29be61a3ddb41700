' Validates a file by comparing a CRC-32, computed over bytes read at offset 128, with a 4-byte
' value stored at offset 115. It returns 4 on a match and 0 otherwise. CheckFile clears a shared
' error flag, then CreateCRCFromFile and ReadCRC each open the file and set that flag on any
' exception, so a failed read never counts as a match. CRC32 fills the shared 256-entry lookup
' table through BuildTable on first use.
Partial Module ModCRC32_Adler


#Region "DeclareStuff"
    Dim IsTableBuilded As Boolean
    Dim lngArrayCRCByte(255) As Integer
    Dim bolTableReady As Boolean
    Dim bolCRCError As Boolean
#End Region
    Public Function CheckFile(ByVal Filename As String) As Integer
        ' Reset first because both helpers only ever set the flag, and it is tested after both
        ' calls have run.
        bolCRCError = False
        If CreateCRCFromFile(Filename) = ReadCRC(Filename) AndAlso Not bolCRCError Then
            CheckFile = 4
        Else
            CheckFile = 0
        End If
    End Function


    Private Function ReadCRC(ByVal Filename As String) As Integer
        Try
            Dim sittings As System.IO.FileStream
            Dim crcvalue As Integer
            Dim Offset As Integer
            Dim bytCRC() As Byte

            ' The stored checksum sits 13 bytes before the region that CreateCRCFromFile hashes at
            ' offset 128.
            Offset = 115
            ReDim bytCRC(4)

            'Zum crc-String springen
            sittings = New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            sittings.Seek(Offset, System.IO.SeekOrigin.Begin)
            sittings.Read(bytCRC, 0, 4)
            sittings.Close()
            sittings = Nothing

            'String in integer umwandeln
            crcvalue = BitConverter.ToInt32(bytCRC, 0)

            Return (crcvalue)

        Catch ex As Exception
            ' The function then returns 0, so CheckFile learns of the failure through the flag
            ' rather than the value.
            bolCRCError = True
            Dim fs As System.IO.FileStream = Nothing

            ' Any error while logging is swallowed, so CheckFile still sees the original failure
            ' only through the flag.
            Try
                'Datei oeffnen
                Filename = "crc_error_log.txt"
                If Not System.IO.File.Exists(Filename) Then
                    fs = New System.IO.FileStream(Filename, System.IO.FileMode.CreateNew)
                Else
                    fs = System.IO.File.Open(Filename, System.IO.FileMode.Append, System.IO.FileAccess.Write)
                End If

                'Text schreiben
                Dim text As String = "CRC ERR " & DateTime.Now.ToString & " " & ex.ToString() & ControlChars.NewLine
                Dim data As Byte() = System.Text.Encoding.Default.GetBytes(text)
                fs.Write(data, 0, data.Length)
                fs.Close()

            Catch ex_log As Exception

            End Try

        End Try


    End Function
    Private Function CreateCRCFromFile(ByVal Filename As String) As Integer
        Try
            Dim sittings As System.IO.FileStream
            Dim crc As Integer
            Dim Offset As Integer
            Dim bytCRC() As Byte

            Offset = 128
            ReDim bytCRC(4)

            'vorhandenes CRC auslesen
            sittings = New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sittings.Seek(Offset, System.IO.SeekOrigin.Begin)
            sittings.Read(bytCRC, 0, 4)
            sittings.Close()

            ' crc is still 0 here, so this starts a fresh CRC. bytCRC(4) holds five elements, so a
            ' length of 4 covers indices 0 to 4: the four bytes read plus one zero byte.
            crc = CRC32(crc, bytCRC, CLng(bytCRC.Length - 1))

            sittings = Nothing

            Return crc

        Catch ex As Exception
            bolCRCError = True
        End Try

    End Function
    Public Function CRC32(ByVal lngCRC32 As Integer, ByRef bArrayIn() As Byte, ByVal dblLength As Long) As Integer
        Dim CRC As Integer
        Dim lngByte As Long
        If Not IsTableBuilded Then
            IsTableBuilded = BuildTable()
        End If
        If Not bolTableReady Then bolTableReady = BuildTable()
        ' An empty array yields 0 without computing anything.
        If UBound(bArrayIn) < LBound(bArrayIn) Then Return 0 'Empty Array
        CRC = lngCRC32 Xor -1
        For lngByte = 0 To dblLength
            ' Shifts CRC right by eight bits. Clearing the low byte and dividing by 256 keeps the
            ' sign, so the mask clears the top byte. The old low byte xored with the input byte
            ' selects the table entry.
            CRC = (CRC And -256) \ 256 And &HFFFFFF Xor lngArrayCRCByte((CRC And &HFF) Xor bArrayIn(lngByte))
        Next
        CRC32 = CRC Xor -1
    End Function

#Region "PreFill CRC SearchArray"
    Private Function BuildTable() As Boolean
        Dim lngCRC As Integer
        Dim intI As Short
        Dim intB As Byte
        For intI = 0 To 255
            lngCRC = intI
            For intB = 0 To 7
                If lngCRC And &H1 Then
                    ' Shifts right by one bit without sign, then applies the reflected CRC-32
                    ' polynomial when the dropped bit was 1. Eight rounds give table entry intI.
                    lngCRC = (lngCRC And -2) \ 2 And &H7FFFFFFF Xor &HEDB88320
                Else
                    lngCRC = (lngCRC And -2) \ 2 And &H7FFFFFFF
                End If
            Next
            lngArrayCRCByte(intI) = lngCRC
        Next
        BuildTable = True
    End Function
#End Region

End Module
