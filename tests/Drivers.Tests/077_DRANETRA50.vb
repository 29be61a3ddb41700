' 077_DRANETRA50 (Modbus RTU, serial): the Modbus slave of 167_DRANETRA41.vb behind RTU framing
' (address, PDU, CRC-16), reached through the serial stand-in.

Imports Xunit

Public Class ModbusRtuGeraet
    Public Slave As New ModbusGeraet

    Private Shared Function Crc(ByVal d As IEnumerable(Of Byte)) As UShort
        Dim c As UShort = &HFFFF
        For Each b As Byte In d
            c = c Xor b
            For i As Integer = 1 To 8
                c = If((c And 1) <> 0, (c >> 1) Xor &HA001US, c >> 1)
            Next
        Next
        Return c
    End Function

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 8 Then Return Nothing
        Dim laenge As Integer = If(p(1) = 15 OrElse p(1) = 16, 9 + p(6), 8)
        If p.Count < laenge Then Return Nothing
        Dim t() As Byte = p.Take(laenge).ToArray
        p.RemoveRange(0, laenge)
        If Crc(t) <> 0 Then Return New Byte() {}
        Dim mbap As New List(Of Byte) From {0, 0, 0, 0, 0, CByte(laenge - 2)}
        mbap.AddRange(t.Take(laenge - 2))
        Dim r As New List(Of Byte)(Slave.Antwort(mbap).Skip(6))
        Dim c As UShort = Crc(r)
        r.Add(CByte(c And &HFF)) : r.Add(CByte(c >> 8))
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_50_Tests
    <Fact>
    Public Sub LiestUndSchreibtRegisterUeberRtu()
        Dim g As New ModbusRtuGeraet
        g.Slave.Register(100) = 4711
        TreiberC.SeriellerPort(5, AddressOf g.Antwort, Sub()
                                                           TreiberC.KanalMitWort7(0, 50, 1, Com:=5)
                                                           Laufzeit.Auftrag(0, 2, 6, 13, 0, 100, 1, "", 1)
                                                           Assert.Equal(4711, Laufzeit.Warte(6, 13, 4711))
                                                           Laufzeit.Auftrag(0, 3, 6, 14, 0, 200, 1, "", 1, 77)
                                                           Assert.True(TreiberC.Bis(Function() g.Slave.Register(200) = 77))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub
End Class
