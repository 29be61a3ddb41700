' 124_DRANETRA26 (MC protocol over TCP): a PLC stand-in for A-compatible 1E frames on loopback.

Imports Xunit

''' <summary>Batch word read (01h) and write (03h) in 1E frames; words by device code and address.</summary>
Public Class MelsecGeraet
    ''' <summary>
    ''' Words are keyed by the device code byte as a character followed by the decimal address, so a
    ''' device code of 44h ('D') at address 100 gives the key "D100".
    ''' </summary>
    Public Worte As New Dictionary(Of String, UShort)

    ''' <summary>
    ''' Consumes one complete 1E frame from the front of the buffer and returns Nothing while bytes
    ''' are still missing.
    ''' </summary>
    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 12 Then Return Nothing
        ' A point count byte of 0 stands for 256 words.
        Dim anz As Integer = If(p(10) = 0, 256, p(10))
        ' Only a write (03h) carries data, two bytes per word after the 12-byte header, so a
        ' one-word write is 14 bytes long.
        Dim laenge As Integer = If(p(0) = 3, 12 + anz * 2, 12)
        If p.Count < laenge Then Return Nothing
        Dim t() As Byte = p.Take(laenge).ToArray
        p.RemoveRange(0, laenge)
        ' The head device number is three bytes, low byte first: 64h 00h 00h gives 100.
        Dim adr As Integer = t(4) + t(5) * 256 + t(6) * 65536
        ' The answer starts with the command with bit 7 set (01h becomes 81h), then a 0 end code.
        Dim r As New List(Of Byte) From {CByte(t(0) Or &H80), 0}
        For i As Integer = 0 To anz - 1
            Dim k As String = ChrW(t(9)) & (adr + i)
            If t(0) = 3 Then
                Worte(k) = CUShort(t(12 + i * 2) + t(13 + i * 2) * 256)
            ElseIf t(0) = 1 Then
                ' Words never written read as 0, and each goes out low byte first.
                Dim w As UShort = If(Worte.ContainsKey(k), Worte(k), 0US)
                r.Add(CByte(w And &HFF)) : r.Add(CByte(w >> 8))
            End If
        Next
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_26_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenregister1E()
        Dim g As New MelsecGeraet
        g.Worte("D100") = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(0, 26, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 3, 0, 100, 1, "", 0)
            Assert.Equal(4711, Laufzeit.Warte(6, 3, 4711))
            Laufzeit.Auftrag(0, 3, 6, 4, 0, 200, 1, "", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Worte.ContainsKey("D200") AndAlso g.Worte("D200") = 77))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub MeldetNichtErreichbareSps()
        ' Nothing listens on the port: after the tolerated repeats the job is reported as failed.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' Set beforehand so that the assertion shows the failed job cleared it.
        CALROZO.ModGlobal.VDF(6, 5).ValidOnlineValue = True
        Laufzeit.Kanal(0, 26, "127.0.0.1", Port.ToString)
        For i As Integer = 1 To 3
            Laufzeit.Auftrag(0, 2, 6, 5, 0, 100, 1, "", 0)
        Next
        Assert.False(CALROZO.ModGlobal.VDF(6, 5).ValidOnlineValue)
        Laufzeit.Beenden(0)
    End Sub
End Class
