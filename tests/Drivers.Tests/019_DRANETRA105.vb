' 019_DRANETRA105 (Allen-Bradley Ethernet DF1) and 134_DRANETRA74 (DF1 serial): an SLC processor
' stand-in that answers DF1 full-duplex frames with PCCC typed read/write (stubs/DF1Comm).

Imports Xunit
Imports CALROZO.ModGlobal

''' <summary>
''' SLC data table: files O0 I1 S2 B3 T4 C5 R6 N7 F8 of 64 elements; the directory in system file 0.
''' </summary>
Public Class DF1Geraet
    ''' <summary>
    ''' Each file is keyed by its type byte in the high byte and its file number in the low byte, so
    ''' N7 is &amp;H89 &lt;&lt; 8 Or 7 = &amp;H8907.
    ''' </summary>
    Private ReadOnly Dateien As New Dictionary(Of Integer, Byte())
    Private Shared ReadOnly Typen() As Byte = {&H8B, &H8C, &H84, &H85, &H86, &H87, &H88, &H89, &H8A}

    Public Sub New()
        For i As Integer = 0 To 8
            ' Each file holds 64 elements of its type's size; T4 (&H86) gets 64 * 6 = 384 bytes,
            ' N7 gets 128.
            Dateien(Typen(i) << 8 Or i) = New Byte(64 * Groesse(Typen(i)) - 1) {}
        Next
    End Sub

    ''' <summary>
    ''' Gives the bytes per element: 6 for &amp;H86, &amp;H87 and &amp;H88 (T4, C5, R6), 4 for
    ''' &amp;H8A (F8), and 2 for the rest.
    ''' </summary>
    Private Shared Function Groesse(ByVal Typ As Byte) As Integer
        Return If(Typ = &H86 OrElse Typ = &H87 OrElse Typ = &H88, 6, If(Typ = &H8A, 4, 2))
    End Function

    ''' <summary>Word (or float) n of file Typ/Nr, e.g. N7 = &amp;H89, 7.</summary>
    Public Property Wort(ByVal Typ As Byte, ByVal Nr As Integer, ByVal n As Integer) As Short
        Get
            ' Word n sits at byte n * 2 whatever the element size, so on a 6-byte file it counts
            ' words, not elements.
            Return BitConverter.ToInt16(Dateien(Typ << 8 Or Nr), n * 2)
        End Get
        Set(ByVal v As Short)
            BitConverter.GetBytes(v).CopyTo(Dateien(Typ << 8 Or Nr), n * 2)
        End Set
    End Property

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' A DLE ACK (&H10 &H06) at the head of the buffer is taken off and gets an empty reply.
        If p.Count >= 2 AndAlso p(0) = &H10 AndAlso p(1) = &H6 Then p.RemoveRange(0, 2) : Return New Byte() {}
        Dim n As New List(Of Byte)
        ' Starts after DLE STX and collects the unstuffed body until DLE ETX; while that is not
        ' yet in the buffer, nothing is taken off it.
        Dim i As Integer = 2
        Do
            If i + 1 >= p.Count Then Return Nothing
            If p(i) = &H10 AndAlso p(i + 1) = &H3 Then Exit Do
            n.Add(p(i))
            i += If(p(i) = &H10, 2, 1)
        Loop
        ' DLE ETX and the two CRC bytes must have arrived before the frame is removed; the CRC is
        ' not checked.
        If p.Count < i + 4 Then Return Nothing
        p.RemoveRange(0, i + 4)
        Dim d As New List(Of Byte)
        Dim Datei() As Byte = Nothing
        ' In the body, n(6) is the function, n(7) the byte count, n(8) the file number, n(9) the
        ' type, n(10) the element and n(11) the subelement; N7 word 5 gives 5 * 2 = 10, and T4
        ' element 2 subelement 1 gives 2 * 6 + 2 = 14.
        Dim Typ As Byte = n(9), Anfang As Integer = n(10) * Groesse(Typ) + n(11) * 2
        ' Type &H81 reads a directory built on the fly: the count 9, then type, number and 64 for
        ' each file.
        If Typ = &H81 Then
            Dim v As New List(Of Byte)(BitConverter.GetBytes(CShort(9)))
            For k As Integer = 0 To 8
                v.Add(Typen(k)) : v.Add(CByte(k)) : v.AddRange(BitConverter.GetBytes(CShort(64)))
            Next
            Datei = v.ToArray
            Anfang = n(10) * 2
        ElseIf Not Dateien.TryGetValue(Typ << 8 Or n(8), Datei) Then
            Datei = Nothing
        End If
        ' Status &H10 marks an unknown file or a range past its end; 2 bytes at offset 127 of N7
        ' reach 129 > 128.
        Dim Status As Byte = If(Datei Is Nothing OrElse Anfang + n(7) > Datei.Length, CByte(&H10), CByte(0))
        If Status = 0 AndAlso n(6) = &HA2 Then d.AddRange(Datei.Skip(Anfang).Take(n(7)))
        If Status = 0 AndAlso n(6) = &HAA Then n.Skip(12).Take(n(7)).ToArray.CopyTo(Datei, Anfang)
        ' The reply swaps n(0) and n(1), answers with command &H4F, and echoes the transaction
        ' bytes n(4) and n(5).
        Dim a As New List(Of Byte) From {n(1), n(0), &H4F, Status, n(4), n(5)}
        a.AddRange(d)
        Dim r As New List(Of Byte) From {&H10, &H6, &H10, &H2}
        For Each b As Byte In a
            r.Add(b)
            If b = &H10 Then r.Add(&H10)
        Next
        ' The CRC runs over the unstuffed reply plus the ETX byte, and is sent low byte first.
        Dim c As Integer = DF1Rahmen.Crc(a.Concat({CByte(3)}))
        r.AddRange({CByte(&H10), CByte(3), CByte(c And &HFF), CByte(c >> 8)})
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_105_Tests
    <Fact>
    Public Sub LiestUndSchreibtN7UeberEthernet()
        Dim g As New DF1Geraet
        g.Wort(&H89, 7, 5) = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(0, 105, "127.0.0.1:" & t.Port)
            Laufzeit.Auftrag(0, 2, 6, 1, 7, 5, 1, "", 1)
            Assert.Equal(4711, Laufzeit.Warte(6, 1, 4711))
            Laufzeit.Auftrag(0, 3, 6, 2, 7, 9, 1, "", 1, 77)
            Assert.True(TreiberC.Bis(Function() g.Wort(&H89, 7, 9) = 77))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
