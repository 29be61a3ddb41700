' 052_DRANETRA77 (LITENET lighting server): a server stand-in on loopback port 6860, the port the
' driver always uses, holding named values; it answers "#GET name", "#SET name=value" and other
' commands, each ended by "END", with "#OK ... END".

Imports Xunit

Public Class LitenetGeraet
    ''' <summary>
    ''' Values are kept as strings by name; a GET for an unknown name answers "0".
    ''' </summary>
    Public Werte As New Dictionary(Of String, String)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim s As String = Text.Encoding.ASCII.GetString(p.ToArray)
        ' The whole buffer is decoded on each call, and nothing is taken until a line "END" has
        ' come.
        Dim e As Integer = s.IndexOf("END" & vbLf)
        If e < 0 Then Return Nothing
        ' e + 4 also removes "END" and its line feed.
        p.RemoveRange(0, e + 4)
        Dim z() As String = s.Substring(0, e).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim r As String = "#OK" & vbLf
        ' The first line is the command; GET answers each of the following names as name=value.
        If z(0) = "#GET" Then
            For Each n As String In z.Skip(1)
                r &= n & "=" & If(Werte.ContainsKey(n), Werte(n), "0") & vbLf
            Next
        ElseIf z(0) = "#SET" Then
            For Each n As String In z.Skip(1)
                ' Each SET line is split at '='; the stored value is what lies between the first
                ' '=' and any second one.
                Werte(n.Split("="c)(0)) = n.Split("="c)(1)
            Next
        End If
        ' Every command, including unknown ones, gets "#OK", any GET lines, then "END".
        Return Text.Encoding.ASCII.GetBytes(r & "END" & vbLf)
    End Function
End Class

''' <summary>Hands the driver's reports on to the runtime's; the report of value 9 for PV 45 waits there until Weiter is set.</summary>
Public Class LangsamerHost
    Implements Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' The runtime's own callback, which gets each report once this host lets it through.
    ''' </summary>
    Public Host As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' ImRueckruf signals that the held report has arrived; Weiter releases it.
    ''' </summary>
    Public ImRueckruf As New Threading.ManualResetEvent(False), Weiter As New Threading.ManualResetEvent(False)

    Public Sub DRANETRA_AuftragFertig(ByVal KanalNR As Short, ByVal AuftragNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_AuftragFertig
        ' The hold is capped at 5000 ms, so a failing test cannot block the poll thread for good.
        If iVKKDat(14) = 45 AndAlso iVKKDat(30) = 9 Then ImRueckruf.Set() : Weiter.WaitOne(5000)
        Host.DRANETRA_AuftragFertig(KanalNR, AuftragNR, iVKKDat)
    End Sub

    Public Sub DRANETRA_Fehler(ByVal KanalNR As Short, ByVal sFehler As String, ByVal iFehlerNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Fehler
        Host.DRANETRA_Fehler(KanalNR, sFehler, iFehlerNR, iVKKDat)
    End Sub

    Public Sub DRANETRA_Ereignis(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Ereignis
        Host.DRANETRA_Ereignis(KanalNR, iVDF)
    End Sub
End Class

Public Class DRANETRA_77_Tests
    <Fact>
    Public Sub LiestUndSetztWert()
        Dim g As New LitenetGeraet
        g.Werte("Raum1 Licht.Level") = "42"
        Using t As New TcpGeraet(AddressOf g.Antwort, Port:=6860)
            Laufzeit.Kanal(0, 77, "127.0.0.1")
            ' The read is repeated until the value arrives, since the first jobs may run before
            ' the connection is up.
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 26, 0, 0, 1, "Raum1 Licht.Level", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 26).Wert = 42
                                     End Function))
            Laufzeit.Auftrag(0, 3, 6, 27, 0, 0, 1, "Raum2 Licht.Level", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Werte.ContainsKey("Raum2 Licht.Level") AndAlso g.Werte("Raum2 Licht.Level") = "77"))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub FuegtGeteilteMeldungZusammen()
        Dim g As New LitenetGeraet
        g.Werte("Raum3 Licht.Level") = "1"
        g.Werte("Raum4 Licht.Level") = "2"
        Using t As New TcpGeraet(AddressOf g.Antwort, Port:=6860)
            Laufzeit.Kanal(0, 77, "127.0.0.1")
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 28, 0, 0, 1, "Raum3 Licht.Level", 0)
                                         Laufzeit.Auftrag(0, 2, 6, 29, 0, 0, 1, "Raum4 Licht.Level", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 29).Wert = 2
                                     End Function))
            ' One read holds a whole event and the head of the next, a later read its rest.
            t.Senden(Text.Encoding.ASCII.GetBytes("#EVENT" & vbLf & "Raum3 Licht.Level=5" & vbLf & "END" & vbLf & "#EVENT" & vbLf & "Raum4"))
            ' The pause keeps the two parts in separate reads, so the driver has to join the tail
            ' to the kept head.
            Threading.Thread.Sleep(300)
            t.Senden(Text.Encoding.ASCII.GetBytes(" Licht.Level=7" & vbLf & "END" & vbLf))
            ' Only the rejoined second event sets PV 29 to 7.
            Assert.Equal(7, Laufzeit.Warte(6, 29, 7))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub MeldetEreignisWaehrendEinesAuftrags()
        Dim g As New LitenetGeraet
        g.Werte("Raum5 Licht.Level") = "5"
        Using t As New TcpGeraet(AddressOf g.Antwort, Port:=6860)
            Dim k As Schnittstellen.iDRANETRA_Type = Laufzeit.Kanal(0, 77, "127.0.0.1")
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 45, 0, 0, 1, "Raum5 Licht.Level", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 45).Wert = 5
                                     End Function))
            ' The runtime is still taking the report of an event from the poll thread while a write job runs on this one.
            Dim h As New LangsamerHost With {.Host = k.HostCallBack}
            k.HostCallBack = h
            t.Senden(Text.Encoding.ASCII.GetBytes("#EVENT" & vbLf & "Raum5 Licht.Level=9" & vbLf & "END" & vbLf))
            ' Waits until the poll thread is stuck inside the report before the write job starts.
            Assert.True(h.ImRueckruf.WaitOne(5000))
            ' This write runs while the report is still pending, so it must not wait on the poll
            ' thread.
            Laufzeit.Auftrag(0, 3, 6, 46, 0, 0, 1, "Raum6 Licht.Level", 0, 77)
            h.Weiter.Set()
            ' Once released, the held event's value 9 reaches PV 45.
            Assert.Equal(9, Laufzeit.Warte(6, 45, 9))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
