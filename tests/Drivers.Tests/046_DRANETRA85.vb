' 046_DRANETRA85 (EATON easyCom over TCP): an easy controller stand-in with its marker bytes, answering
' read (flag 0) and write (flag &H20) telegrams of object 10 (marker words).

Imports Xunit

Public Class EasyGeraet
    ''' <summary>
    ''' 512 marker bytes, read and written as little-endian words at byte n * 2.
    ''' </summary>
    Public Merker(511) As Byte

    Public Property Wort(ByVal n As Integer) As Short
        Get
            Return BitConverter.ToInt16(Merker, n * 2)
        End Get
        Set(ByVal v As Short)
            BitConverter.GetBytes(v).CopyTo(Merker, n * 2)
        End Set
    End Property

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' p(1) counts the bytes after the first two, so the telegram is only taken once all p(1) +
        ' 2 bytes are in.
        If p.Count < 2 OrElse p.Count < p(1) + 2 Then Return Nothing
        Dim t() As Byte = p.Take(p(1) + 2).ToArray
        p.RemoveRange(0, t.Length)
        ' A wrong header byte or any object other than 10 gets the error reply with 1 in byte 2
        ' and 6 in byte 4.
        If t(0) <> &H45 OrElse t(4) <> 10 Then Return {&H65, 5, 1, 0, 6, 0, 0}
        If (t(2) And &H20) <> 0 Then
            ' The write data starts at byte 7 and leaves out the last two bytes; the little-endian
            ' bytes 5-6 give the marker byte address.
            Array.Copy(t, 7, Merker, t(5) Or t(6) << 8, t.Length - 9)
            Return {&H65, 5, 0, 0, 0, 0, 0}
        End If
        ' For a read, t(5) is the byte offset and t(6) the word count, so one word gives a length
        ' byte of 6 and 2 data bytes.
        Dim r As New List(Of Byte) From {&H65, CByte(4 + t(6) * 2), 0, 0}
        r.AddRange(Merker.Skip(t(5)).Take(t(6) * 2))
        r.AddRange({CByte(0), CByte(0)})
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_85_Tests
    <Fact>
    Public Sub LiestUndSchreibtMerkerwort()
        Dim g As New EasyGeraet
        g.Wort(3) = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            TreiberC.KanalMitWort7(0, 85, 1, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 20, 10, 3, 1, "", 0)
            Assert.Equal(4711, Laufzeit.Warte(6, 20, 4711))
            Laufzeit.Auftrag(0, 3, 6, 21, 10, 5, 1, "", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Wort(5) = 77))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub LiestOhneTopicNameUeberPort10001()
        Dim g As New EasyGeraet
        g.Wort(3) = 815
        ' Nothing listens but port 10001, so this read only succeeds if the driver, given no port,
        ' connects there.
        Using New TcpGeraet(AddressOf g.Antwort, 0, 10001)
            TreiberC.KanalMitWort7(0, 85, 1, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 22, 10, 3, 1, "", 0)
            Assert.Equal(815, Laufzeit.Warte(6, 22, 815))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
