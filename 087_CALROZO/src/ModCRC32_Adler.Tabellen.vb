' Table-driven CRC over the first len bytes of buf. Each byte is XORed with the low byte of the
' running value, looked up in ft and combined with that value shifted right by 8. ft must hold 256
' entries before the first call. init and the result are used without any XOR, so calls chain.
Option Strict On

Partial Module ModCRC32_Adler
    Private ft1(255) As Integer
    Private ft0() As Integer
    Private FTable() As Integer
    Private ft() As Integer
    Private FullTable(4 * 256 - 1) As Integer

    Public Function CRC32(ByVal init As Integer, ByRef buf() As Byte, ByVal len As Integer) As Integer

        Dim k, x As Integer
        Dim c, d As Integer

        Dim index As Integer = 0
        Dim length As Integer = len

        c = init
        ' Handles four bytes per pass, then the tail; len 6 gives one pass and two single steps.
        While (length >= 4)

            c = ft(buf(index) Xor (c And &HFF)) Xor (c >> 8)
            index += 1
            c = ft(buf(index) Xor (c And &HFF)) Xor (c >> 8)
            index += 1
            c = ft(buf(index) Xor (c And &HFF)) Xor (c >> 8)
            index += 1
            c = ft(buf(index) Xor (c And &HFF)) Xor (c >> 8)
            index += 1
            length -= 4
        End While

        While (length > 0)
            c = ft(buf(index) Xor (c And &HFF)) Xor (c >> 8)
            index += 1
            length -= 1
        End While
        Return c
    End Function

End Module
