''' <summary>
''' Computes a table-driven CRC over a byte array: the shared constructor fills 256 entries by
''' shifting each byte value eight times and XORing the polynomial when the low bit is set.
''' ComputeChecksum starts from all ones and inverts the result at the end.
''' </summary>
Public Class Crc32
    Private Shared table As UInt32()

    Shared Sub New()
        Dim poly As UInt32 = &HEDB88320UI
        table = New UInt32(255) {}
        Dim temp As UInt32 = 0
        For i As UInteger = 0 To table.Length - 1
            temp = i
            For j As Integer = 8 To 1 Step -1
                If (temp And 1) = 1 Then
                    temp = (temp >> 1) Xor poly
                Else
                    temp >>= 1
                End If
            Next j
            table(CInt(i)) = temp
        Next i
    End Sub

    Public Shared Function ComputeChecksum(bytes As Byte()) As UInt32
        Dim crc As UInt32 = &HFFFFFFFFUI
        For i As Integer = 0 To bytes.Length - 1
            Dim index As Byte = CType(((crc) And &HFF) Xor bytes(i), Byte)
            crc = (crc >> 8) Xor table(index)
        Next i
        ' An empty array skips the loop, so Not &HFFFFFFFF returns 0.
        Return Not crc
    End Function
End Class
