' 082_DRANETRA56 (S7 over IBH NetLink): an IBH-Link stand-in on loopback answering MPI read and write tasks.

Imports Xunit

''' <summary>16-byte task header, data after it; bytes by area code (task byte 6) and DB number, words high byte first.</summary>
Public Class IbhGeraet
    Inherits SpsSpeicher

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 16 OrElse p.Count < 8 + p(2) Then Return Nothing
        Dim t() As Byte = p.Take(8 + p(2)).ToArray
        p.RemoveRange(0, t.Length)
        ' DB tasks (31h) carry the DB number in bytes 10/11 and the offset in 9/12, the others the offset in 11/12.
        Dim db As Integer = If(t(6) = &H31, t(10) + t(11) * 256, CInt(t(9)))
        Dim adr As Integer = If(t(6) = &H31, t(9), t(11)) * 256 + t(12), n As Integer = t(13)
        Dim r As New List(Of Byte) From {t(1), t(0), 8, t(3), 0, 0}
        r.AddRange(t.Skip(6).Take(10))
        If t(15) = 2 Then
            Array.Copy(t, 16, Bereich(t(6), db), adr, n)
        Else
            r(2) = CByte(8 + n) : r.AddRange(Bereich(t(6), db).Skip(adr).Take(n))
        End If
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_56_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenbausteinUeberIbhLink()
        Dim g As New IbhGeraet
        g.Bereich(&H31, 5)(10) = &H12 : g.Bereich(&H31, 5)(11) = &H34
        ' Station 1 is the IBH-Link on this machine, MPI address 2, in the driver's settings file beside it.
        Dim Ini As String = Laufzeit.Ordner & "Dranetra_IBHNET.INI"
        IO.File.WriteAllText(Ini, "1=127.0.0.1:2" & vbCrLf)
        Try
            Using New TcpGeraet(AddressOf g.Antwort, 0, 1099)
                Laufzeit.Kanal(0, 56)
                Laufzeit.Auftrag(0, 2, 6, 7, 5, 10, 1, "", 1)
                Assert.Equal(&H1234, Laufzeit.Warte(6, 7, &H1234))
                Laufzeit.Auftrag(0, 3, 6, 8, 5, 20, 1, "", 1, 77)
                Assert.True(TreiberC.Bis(Function() g.Bereich(&H31, 5)(21) = 77))
                Laufzeit.Beenden(0)
            End Using
        Finally
            IO.File.Delete(Ini)
        End Try
    End Sub

    <Fact>
    Public Sub VerbindetNeuNachdemDasGeraetGetrenntHat()
        Dim g As New IbhGeraet, Trennen As Boolean
        g.Bereich(&H31, 5)(10) = &H12 : g.Bereich(&H31, 5)(11) = &H34
        Dim Ini As String = Laufzeit.Ordner & "Dranetra_IBHNET.INI"
        IO.File.WriteAllText(Ini, "1=127.0.0.1:2" & vbCrLf)
        Try
            ' The device drops the connection once, as on a restart; a later job connects again.
            Using New TcpGeraet(Function(p As List(Of Byte)) As Byte()
                                    If Trennen Then Trennen = False : Throw New IO.IOException("Neustart")
                                    Return g.Antwort(p)
                                End Function, 0, 1099)
                Laufzeit.Kanal(0, 56)
                Laufzeit.Auftrag(0, 2, 6, 9, 5, 10, 1, "", 1)
                Assert.Equal(&H1234, Laufzeit.Warte(6, 9, &H1234))
                g.Bereich(&H31, 5)(10) = &H56 : g.Bereich(&H31, 5)(11) = &H78
                Trennen = True
                For i As Integer = 1 To 8
                    Laufzeit.Auftrag(0, 2, 6, 9, 5, 10, 1, "", 1)
                    If VDF(6, 9).Wert = &H5678 Then Exit For
                Next
                Assert.Equal(&H5678, Laufzeit.Warte(6, 9, &H5678))
                Laufzeit.Beenden(0)
            End Using
        Finally
            IO.File.Delete(Ini)
        End Try
    End Sub
End Class
