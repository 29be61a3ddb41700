''' <summary>
''' Stateless helpers convert between bytes, integers, and binary, hex or two-character string
''' forms. The byte-based methods rely on BitConverter, so byte order follows the running machine.
''' </summary>
Public Class DefaultConverter

    ''' <summary>
    ''' The array holds three bytes, but ToInt16 reads only the first two. On a little-endian
    ''' machine Byte1 is the low byte, so B2I(1, 2) gives 513.
    ''' </summary>
    Public Function B2I(Byte1 As Byte, Byte2 As Byte) As Int16
        Dim tA(2) As Byte
        tA(0) = Byte1
        tA(1) = Byte2
        Return BitConverter.ToInt16(tA, 0)
    End Function

    Public Function B2L(Byte1 As Byte, Byte2 As Byte, Byte3 As Byte, Byte4 As Byte) As Int32
        Dim tA(4) As Byte
        tA(0) = Byte1
        tA(1) = Byte2
        tA(2) = Byte3
        tA(3) = Byte4
        Return BitConverter.ToInt32(tA, 0)
    End Function

    ''' <summary>
    ''' pos must be 0 to 3, the indices of the four bytes from GetBytes.
    ''' </summary>
    Public Function I2B(Int As Integer, pos As Integer) As Byte
        Dim tA() As Byte
        tA = BitConverter.GetBytes(Int)
        Return tA(pos)
    End Function

    Public Function I2B(Int As Integer) As Byte()
        Dim tA() As Byte
        tA = BitConverter.GetBytes(Int)
        Return tA
    End Function

    Public Function IsBit16(iValue As Int16, BitOffset As Byte) As Boolean
        Try
            Dim tI As Integer
            tI = CInt(iValue)
            ' Example: iValue 10 with BitOffset 1 gives 10 And 2 = 2, so True. Any exception
            ' yields False.
            Return (tI And Math.Pow(2, BitOffset)) <> 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Decimal2Binary(Dec As Integer) As String
        Return Convert.ToString(Dec, 2)
    End Function

    Public Function Binary2Decimal(BinaryString As String) As Integer
        Dim DECIMAL_VALUE As Integer = 0
        Dim DECIMAL_TEMP As Integer
        For INDEX = 0 To BinaryString.Length - 1
            ' Shifts the running value left and adds each digit, so '101' goes 1, 2, 5. An empty
            ' string returns 0.
            DECIMAL_TEMP = DECIMAL_VALUE << 1
            DECIMAL_VALUE = DECIMAL_TEMP + _
                       Int32.Parse(BinaryString.Substring(INDEX, 1))
        Next
        Return DECIMAL_VALUE
    End Function

    Public Function Decimal2Hex(Dec As Integer) As String
        Return Dec.ToString("X")
    End Function

    Public Function [String2Int](str As String) As Integer
        Dim iValue, t0 As Integer
        Dim b0, b1 As Byte

        If str.Length > 2 Then
            str = str.Substring(0, 2)
        End If

        If str.Length = 0 Then
            str = "  "
        End If

        ' The loop runs once, because str has at most two characters. 'AB' gives hex 41 and 42,
        ' read as &H4142 = 16706. A single character leaves b1 at 0.
        For t0 = 1 To str.Length Step 2
            b0 = Asc(Mid(str, t0, 1))
            If str.Length > 1 Then
                b1 = Asc(Mid(str, t0 + 1, 1)) '<--- Absturz bei ungerader Länge? Wurde berücksichtigt
            Else
                Console.WriteLine("ff")
            End If
            iValue = Val("&H" & Right("00" & Hex(b0), 2) & Right("00" & Hex(b1), 2))
        Next

        Return iValue
    End Function

End Class
