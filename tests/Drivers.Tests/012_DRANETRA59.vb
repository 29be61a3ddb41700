' 012_DRANETRA59 (S5 fetch/write over TCP): an S5 stand-in with its data blocks, answering the
' 16-byte fetch (opcode 5) and write (opcode 3) telegrams.

Imports Xunit

''' <summary>
''' Answers the driver's fetch and write telegrams from the DB table, sending each word high byte
''' first.
''' </summary>
Public Class FetchWriteGeraet
    ''' <summary>Data words by data block number.</summary>
    Public DB(255, 2047) As Short

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' Returning Nothing leaves the bytes in p until a whole 16-byte header has arrived.
        If p.Count < 16 Then Return Nothing
        Dim Schreiben As Boolean = (p(5) = 3)
        ' Byte 9 is the data block, bytes 10-11 the word offset and bytes 12-13 the word count,
        ' each high byte first.
        Dim Nr As Integer = p(9), Offset As Integer = p(10) * 256 + p(11), Anzahl As Integer = p(12) * 256 + p(13)
        ' A write carries its words after the header, so it waits until all Anzahl × 2 data bytes
        ' are in.
        If Schreiben AndAlso p.Count < 16 + Anzahl * 2 Then Return Nothing
        Dim r As New List(Of Byte) From {Asc("S"), Asc("5"), 16, 1, 3, If(Schreiben, 4, 6), 15, 3, 0, 255, 7, 0, 0, 0, 0, 0}
        For i As Integer = 0 To Anzahl - 1
            If Schreiben Then
                ' Makes the two bytes a signed word: -77 arrives as 255,179, 255*256+179 = 65459,
                ' less 65536 gives -77.
                DB(Nr, Offset + i) = CShort(p(16 + i * 2) * 256 + p(17 + i * 2) - If(p(16 + i * 2) > 127, 65536, 0))
            Else
                r.Add(CByte((DB(Nr, Offset + i) >> 8) And &HFF)) : r.Add(CByte(DB(Nr, Offset + i) And &HFF))
            End If
        Next
        ' Takes only this telegram off the buffer, so a following one waits for the next call.
        p.RemoveRange(0, If(Schreiben, 16 + Anzahl * 2, 16))
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_59_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenwortUeberFetchWrite()
        Dim g As New FetchWriteGeraet
        g.DB(10, 4) = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            TreiberC.KanalMitWort7(0, 59, 1, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 17, 10, 4, 1, "", 0)
            Assert.Equal(4711, Laufzeit.Warte(6, 17, 4711))
            Laufzeit.Auftrag(0, 3, 6, 18, 10, 8, 1, "", 0, -77)
            Assert.True(TreiberC.Bis(Function() g.DB(10, 8) = -77))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub VerbindetNachAbbruchNeu()
        Dim g As New FetchWriteGeraet
        g.DB(10, 4) = 4711
        Dim Trennen As Boolean
        ' the PLC drops the connection on the second job; the driver waits out the reply and connects anew
        Using t As New TcpGeraet(Function(p)
                                     ' The flag is cleared before throwing, so only one job fails
                                     ' and later jobs get answers.
                                     If Trennen Then Trennen = False : Throw New IO.IOException()
                                     Return g.Antwort(p)
                                 End Function)
            TreiberC.KanalMitWort7(0, 59, 1, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 17, 10, 4, 1, "", 0)
            Assert.Equal(4711, Laufzeit.Warte(6, 17, 4711))
            Trennen = True
            Laufzeit.Auftrag(0, 2, 6, 17, 10, 4, 1, "", 0)
            ' The new value can only reach the VDF through a job answered after the reconnect.
            g.DB(10, 4) = 815
            Laufzeit.Auftrag(0, 2, 6, 17, 10, 4, 1, "", 0)
            Assert.Equal(815, Laufzeit.Warte(6, 17, 815))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
