' 070_DRANETRA81 (KNXnet/IP tunnelling): a KNX IP interface stand-in on UDP port 3671.

Imports Xunit

''' <summary>
''' Connect (0205), connection state (0207), disconnect (0209) and tunnelling requests (0420) with
''' cEMI L_Data: a GroupValueWrite stores the value of its group address, a GroupValueRead is
''' acknowledged and answered by an L_Data.ind GroupValueResponse.
''' </summary>
Public Class KnxGeraet
    ''' <summary>
    ''' Values by group address; 1/1/3 is 1 &lt;&lt; 11 Or 1 &lt;&lt; 8 Or 3 = &amp;H903.
    ''' </summary>
    Public Gruppen As New Dictionary(Of Integer, Byte())
    ''' <summary>
    ''' Sequence counter of the device's own tunnelling requests; it wraps from 255 to 0.
    ''' </summary>
    Private Folge As Byte
    ''' <summary>
    ''' An indication waiting to be sent; a call with an empty buffer hands it out and clears it.
    ''' </summary>
    Private Nachricht() As Byte

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then
            Dim a() As Byte = Nachricht
            Nachricht = Nothing
            Return a
        End If
        ' Bytes 2-3 of the KNXnet/IP header hold the service type.
        Select Case p(2) * 256 + p(3)
            Case &H205 : Return New Byte() {6, &H10, 2, 6, 0, 20, 1, 0, 8, 1, 127, 0, 0, 1, &HE, &H57, 4, 4, &H11, &HFF}
            Case &H207 : Return New Byte() {6, &H10, 2, 8, 0, 8, 1, 0}
            Case &H209 : Return New Byte() {6, &H10, 2, &HA, 0, 8, 1, 0}
            Case &H420
                ' The cEMI destination is at bytes 16-17; the APCI bits &H80 in byte 20 mark a
                ' GroupValueWrite.
                Dim Ziel As Integer = p(16) * 256 + p(17)
                If (p(20) And &HC0) = &H80 Then
                    ' The write data starts at byte 21, so 1234 is stored as {4, &HD2}.
                    Gruppen(Ziel) = p.Skip(21).ToArray
                Else
                    Dim Wert() As Byte = Nothing
                    If Not Gruppen.TryGetValue(Ziel, Wert) Then Wert = New Byte() {0}
                    ' An L_Data.ind (&H29) from &H11FF to the same group with APCI &H40
                    ' (response); the length byte is the data length plus 1.
                    Dim n As New List(Of Byte) From {6, &H10, 4, &H20, 0, 0, 4, 1, Folge, 0, &H29, 0, &HBC, &HE0, &H11, &HFF, p(16), p(17), CByte(Wert.Length + 1), 0, &H40}
                    n.AddRange(Wert)
                    ' Byte 5 of the header takes the total length, known only once the value has
                    ' been added.
                    n(5) = CByte(n.Count)
                    Nachricht = n.ToArray
                    Folge = CByte((Folge + 1) Mod 256)
                End If
                ' The tunnelling ack echoes the request's sequence byte p(8) with status 0.
                Return New Byte() {6, &H10, 4, &H21, 0, 10, 4, 1, p(8), 0}
        End Select
        Return New Byte() {}
    End Function
End Class

Public Class DRANETRA_81_Tests
    <Fact>
    Public Sub LiestUndSchreibtGruppenadresse()
        Dim g As New KnxGeraet
        g.Gruppen(&H903) = New Byte() {1, 2}
        Using New UdpGeraet(AddressOf g.Antwort, 3671)
            Laufzeit.Kanal(0, 81, "127.0.0.1", "127.0.0.1:52001")
            Laufzeit.Auftrag(0, 2, 5, 26, 0, 0, 1, "1/1/3", 0)
            Threading.Thread.Sleep(300)
            ' The first read makes the response; after the pause the second read finds the value,
            ' {1, 2} = 1 * 256 + 2 = 258.
            Laufzeit.Auftrag(0, 2, 5, 26, 0, 0, 1, "1/1/3", 0)
            Assert.Equal(258, Laufzeit.Warte(5, 26, 258))
            Laufzeit.Auftrag(0, 3, 5, 27, 0, 0, 1, "1/1/4", 0, 1234)
            Threading.Thread.Sleep(200)
            Laufzeit.Beenden(0)
        End Using
        ' 1234 is &H04D2, so group 1/1/4 (&H904) must hold {4, &HD2}.
        Assert.Equal(New Byte() {4, &HD2}, g.Gruppen(&H904))
    End Sub
End Class
