Imports System
Imports System.Text
Imports System.Convert

Module ModSignData

    Public Function UnSignData(ByVal instring As String, ByVal Key As Integer, ByRef Valid As Boolean) As String

        UnSignData = instring
        Valid = True

        If (instring.Length > 4) Then

            If (Microsoft.VisualBasic.Left(instring, 6) = "LanneTec_") Then

                Dim sourceCRC As Integer = CInt(Val("&H" & StringReverse(Microsoft.VisualBasic.Right(instring, 8))))
                instring = Mid(instring, 7, instring.Length - 14)
                Dim bytes() As Byte = Convert.FromBase64String(instring)
                Dim aktCRC As Integer = ModCRC32_Adler.CRC32(Key, bytes, CLng(bytes.Length - 1))
                ByteCrypt(bytes)
                UnSignData = B2String(bytes, 0, CShort(bytes.Length))
                If (aktCRC <> sourceCRC) Then
                    Valid = False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' XORs each byte with the reversed phrase, repeating the phrase every phrase-length bytes.
    ''' Applying it twice restores the input, so both directions use it.
    ''' </summary>
    Public Sub ByteCrypt(ByRef b() As Byte)
        Dim reverse As String = StringReverse("--- LanneTec Prozesstechnik ---")
        Dim ca() As Byte = Encoding.Default.GetBytes(reverse)
        Dim j As Integer
        Dim i As Integer
        For j = 0 To b.Length - 1
            i = i + 1
            If (i > reverse.Length) Then
                i = 1
            End If
            b(j) = b(j) Xor ca(i - 1)
        Next
    End Sub

    Public Function SignData(ByVal instring As String, ByVal Key As Integer) As String

        Dim ba() As Byte = System.Text.Encoding.Default.GetBytes(instring)
        ByteCrypt(ba)
        SignData = Convert.ToBase64String(ba, 0, instring.Length)

        Dim CRC As Integer = ModCRC32_Adler.CRC32(Key, ba, CLng(ba.Length - 1))
        ' The checksum is zero-padded to eight hex digits and then reversed: &H1A2B becomes
        ' 00001A2B and then B2A10000. UnSignData reverses the last eight characters again before
        ' parsing them as hex.
        SignData = "LanneTec_" & SignData & StringReverse(Microsoft.VisualBasic.Right("00000000" & Hex(CRC), 8))

    End Function

    Private Function StringReverse(ByVal Instring As String) As String
        Dim i As Integer
        Dim ret As New StringBuilder(Instring.Length)
        For i = Instring.Length To 1 Step -1
            ret.Append(Mid(Instring, i, 1))
        Next

        StringReverse = ret.ToString

    End Function
End Module
