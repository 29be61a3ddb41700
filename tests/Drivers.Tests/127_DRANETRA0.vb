' 127_DRANETRA0 (TCPIP INTERN): a stand-in for another runtime's TCP server, in its text protocol.

Imports Xunit

''' <summary>!V126Z; ?GR/PV/0/Bits§Adr gives §Adr#w;w;Z; !GR/PV/0/Bits#w;w; stores; with Gesperrt a read gets <>13 (no rights); the first Schweigen reads get no answer. Words by GR * 256 + PV.</summary>
Public Class InternGeraet
    ''' <summary>
    ''' Words are keyed by GR * 256 + PV, so GR 3 and PV 4 give 772.
    ''' </summary>
    Public Worte As New Dictionary(Of Integer, Short)
    Public Gesperrt As Boolean
    ''' <summary>
    ''' The number of read requests still to be swallowed without an answer, counted down per read.
    ''' </summary>
    Public Schweigen As Integer
    ''' <summary>
    ''' Code page 28591 maps each byte to exactly one character, so '§' stays one byte and the match
    ''' length in bytes equals the bytes to remove.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
    ''' <summary>
    ''' Anchored at the start of the buffer. Groups 2 to 5 belong to a read (GR, PV, bit count, the
    ''' address text to echo), and groups 6 to 9 belong to a write (GR, PV, bit count, the word
    ''' list).
    ''' </summary>
    Private Shared ReadOnly Muster As New Text.RegularExpressions.Regex("^(!V\d+Z|\?(\d+)/(\d+)/\d+/(\d+)§(\d+/\d+/\d+/\d+)|!(\d+)/(\d+)/\d+/(\d+)#((?:-?\d+;)+))")

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' The whole buffer is decoded each call, and Nothing is returned until a complete request
        ' stands at its front.
        Dim m As Text.RegularExpressions.Match = Muster.Match(Latin1.GetString(p.ToArray))
        If Not m.Success Then Return Nothing
        p.RemoveRange(0, Latin1.GetByteCount(m.Value))
        If m.Groups(2).Success AndAlso Gesperrt Then
            Return Latin1.GetBytes("<>13")
        ElseIf m.Groups(2).Success AndAlso Schweigen > 0 Then
            ' The request is consumed but answered with an empty array, so the driver sees only
            ' silence.
            Schweigen -= 1
        ElseIf m.Groups(2).Success Then
            Dim a As String = "§" & m.Groups(5).Value & "#"
            ' The word count is the bit count divided by 16: "?3/4/0/16§2/0/0/1" asks for one word
            ' and, with 99 stored, gets "§2/0/0/1#99;Z".
            For i As Integer = 0 To CInt(m.Groups(4).Value) \ 16 - 1
                Dim w As Short = 0
                ' Words never stored read as 0.
                Worte.TryGetValue(CInt(m.Groups(2).Value) * 256 + CInt(m.Groups(3).Value) + i, w)
                a &= w & ";"
            Next
            Return Latin1.GetBytes(a & "Z")
        ElseIf m.Groups(6).Success Then
            ' The trailing ';' is trimmed first so that splitting leaves no empty last element.
            Dim w() As String = m.Groups(9).Value.TrimEnd(";"c).Split(";"c)
            For i As Integer = 0 To w.Length - 1
                Worte(CInt(m.Groups(6).Value) * 256 + CInt(m.Groups(7).Value) + i) = CShort(w(i))
            Next
        End If
        ' The version message, a swallowed read and a write all get an empty answer.
        Return New Byte() {}
    End Function
End Class

Public Class DRANETRA_0_Tests
    <Fact>
    Public Sub LiestUndSchreibtBeiDerGegenstelle()
        Dim g As New InternGeraet
        g.Worte(3 * 256 + 4) = 99
        Using d As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(8, 0, "127.0.0.1", d.Port.ToString)
            Laufzeit.Auftrag(8, 2, 5, 24, 3, 4, 1, "", 1)
            Assert.Equal(99, Laufzeit.Warte(5, 24, 99))
            Laufzeit.Auftrag(8, 3, 5, 25, 3, 5, 1, "", 1, 11)
            Threading.Thread.Sleep(200)
            Laufzeit.Beenden(8)
        End Using
        Assert.Equal(11S, g.Worte(3 * 256 + 5))
    End Sub

    <Fact>
    Public Sub LiestImZweitenVersuchNachEinerUnbeantwortetenAnfrage()
        ' The first read goes unanswered, so 42 can arrive only if the driver repeats the request.
        Dim g As New InternGeraet With {.Schweigen = 1}
        g.Worte(3 * 256 + 6) = 42
        Using d As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(8, 0, "127.0.0.1", d.Port.ToString)
            Laufzeit.Auftrag(8, 2, 5, 26, 3, 6, 1, "", 1)
            Laufzeit.Beenden(8)
        End Using
        Assert.Equal(42S, VDF(5, 26).Wert)
    End Sub

    <Fact>
    Public Sub MeldetAbgewieseneLeseanfrage()
        Dim g As New InternGeraet With {.Gesperrt = True}
        ' Set beforehand so that the assertion shows the refused read cleared it.
        VDF(5, 30).ValidOnlineValue = True
        Using d As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(8, 0, "127.0.0.1", d.Port.ToString)
            Laufzeit.Auftrag(8, 2, 5, 30, 3, 4, 1, "", 1)
            Laufzeit.Beenden(8)
        End Using
        Assert.False(VDF(5, 30).ValidOnlineValue)
    End Sub

    <Fact>
    Public Sub LiestStationsadresseAusAdressdatei()
        ' The address file beside the driver has a heading and a blank line before the station.
        Dim g As New InternGeraet
        g.Worte(3 * 256 + 7) = 55
        Dim Datei As String = Laufzeit.Ordner & "#IP_Adr.DAT"
        ' The address file holds a heading, a blank line and then the row for station 2.
        IO.File.WriteAllText(Datei, "Station,IP" & vbCrLf & vbCrLf & "2,127.0.0.1" & vbCrLf)
        Try
            Using d As New TcpGeraet(AddressOf g.Antwort)
                ' The job names station 2, and its IP address comes only from the file's row.
                Laufzeit.Kanal(8, 0, "!#IP_Adr_File", d.Port.ToString)
                Laufzeit.Auftrag(8, 2, 5, 27, 3, 7, 1, "", 2)
                Laufzeit.Beenden(8)
            End Using
        Finally
            ' The file is removed even when the channel or the job throws.
            IO.File.Delete(Datei)
        End Try
        Assert.Equal(55S, VDF(5, 27).Wert)
    End Sub
End Class
