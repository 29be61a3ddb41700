''' <summary>
''' Reads and writes bit fields inside 16-bit Short values, with bit 0 as the least significant bit.
''' GetBits16 and SetBits16 walk a field one bit at a time through IsBit16, SetBit16 and ClearBit16.
''' Results are narrowed to Short by taking the low two bytes of a wider value, so bit 15 comes back
''' as the sign. Each function catches its own errors, which then give 0 or False instead of an
''' exception.
''' </summary>
Module ModSMHelper

    ''' <summary>
    ''' Adds 2^(i - 1) for each set bit at BitOffset + i - 1. For example, 176 with offset 4 and
    ''' count 4 reads bits 4 to 7 as 1, 1, 0, 1, giving 11; a count below 1 gives 0.
    ''' </summary>
    Function GetBits16(ByRef iValue As Short, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Short
        Try
            If BitCount < 1 Then
                GetBits16 = 0
                Exit Function
            End If
            Dim i As Byte
            Dim val As Integer
            For i = 1 To BitCount
                If IsBit16(iValue, CByte(i + BitOffset - 1)) Then val += CInt(2 ^ (i - 1))
            Next i
            Try
                GetBits16 = BitConverter.ToInt16(BitConverter.GetBytes(val), 0)
            Catch ex As Exception
            End Try
        Catch
            GetBits16 = 0 'Ungültige Parameter
        End Try
    End Function

    ''' <summary>
    ''' Copies the low BitCount bits of iValue2 into iValue starting at BitOffset. For example,
    ''' iValue 0, iValue2 5, offset 2 and count 3 give 20.
    ''' </summary>
    Function SetBits16(ByRef iValue As Short, ByRef iValue2 As Short, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Integer
        Try
            Dim result As Short = iValue
            For i As Byte = 1 To BitCount
                If IsBit16(iValue2, CByte(i - 1)) Then
                    result = SetBit16(result, CByte(i + BitOffset - 1))
                Else
                    result = ClearBit16(result, CByte(i + BitOffset - 1))
                End If
            Next
            Try
                SetBits16 = result
            Catch ex As Exception
            End Try
        Catch
        End Try
    End Function

    Function IsBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Boolean
        Try
            ' Bits above 15 do not exist in a Short and always read as False.
            If BitOffset > 15 Then
                IsBit16 = False
                Exit Function
            End If

            IsBit16 = (iValue And (2 ^ BitOffset)) <> 0
        Catch
            IsBit16 = False 'nur der Vollständigkeit halber...
        End Try
    End Function

    Function SetBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short

        Try
            If BitOffset > 15 Then
                SetBit16 = 0
                Exit Function
            End If

            SetBit16 = BitConverter.ToInt16(BitConverter.GetBytes(iValue Or (2 ^ BitOffset)), 0)
        Catch
        End Try

    End Function

    Function ToggleBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        Try
            Dim Vergleichswert As Short = BitConverter.ToInt16(BitConverter.GetBytes(CInt(2 ^ BitOffset)), 0)
            ' iValue is ByRef, so the caller's variable is toggled as well as returned.
            iValue = iValue Xor Vergleichswert
            ToggleBit16 = iValue
        Catch
        End Try

    End Function

    Function ClearBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short

        Try
            If IsBit16(iValue, BitOffset) Then
                ' The Integer mask is narrowed back to its low 16 bits; for example, -1 with
                ' offset 15 gives 32767.
                Dim NegativeValue As Integer = Not CInt(2 ^ BitOffset)
                ClearBit16 = BitConverter.ToInt16(BitConverter.GetBytes(iValue And NegativeValue), 0)
            Else
                ClearBit16 = iValue
            End If
        Catch
            ClearBit16 = 0 'ungültiger Parameter o.ü.
        End Try

    End Function


End Module
