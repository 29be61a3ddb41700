' Runs an ISO-on-TCP server for S7 clients. A background thread accepts connections on port 102,
' admits only whitelisted addresses and registers each admitted client in a hashtable under a
' random unique ID. Each client's TextErhalten event hands its receive buffer to
' AuftragBearbeiten, which cuts complete TPKT frames off the front and answers connection
' requests, Setup Communication and single-item Read Var / Write Var jobs against the VDF process
' values. Disconnected removes the client from the table again. StopServer sets the shared stop
' flag and stops the listener, so the blocking accept throws and the thread ends.
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO
Public Class c_ISO_TCP_Server : Implements IDisposable
    Dim ISO_Server_Th As Thread
    Dim TCP_Server As TcpListener
    ''' <summary>
    ''' Admitted clients keyed by the ID from MakeUniqueClientID; adds and removes are done under
    ''' SyncLock on this table.
    ''' </summary>
    Dim ISO_TCP_Server_Clients As New Hashtable

    ' ISO-on-TCP (RFC 1006), der Port der S7-Steuerungen
    Dim mPort As Integer = 102

    Public Shared ReadOnly Property ServerStopped As Boolean
        Get
            Return m_bStop
        End Get
    End Property
    ''' <summary>
    ''' Shared flag, so New on any instance clears it and StopServer on any instance sets it for
    ''' all.
    ''' </summary>
    Private Shared m_bStop As Boolean = False
    ''' <summary>
    ''' Overwritten on every accept; admitted connections stay reachable through the hashtable.
    ''' </summary>
    Private WithEvents client As Lannetec_ISO_TCP_Client
    Public Shared tw As TextWriter = Nothing

    Public Function GetClientCount() As Integer
        Return ISO_TCP_Server_Clients.Count
    End Function


    ''' <summary>
    ''' The listener is created on the new thread, not here, so TCP_Server can still be Nothing just
    ''' after New returns.
    ''' </summary>
    Public Sub New()
        m_bStop = False
        ISO_Server_Th = New Thread(AddressOf AufAnfragenWarten)
        ISO_Server_Th.IsBackground = True ' wartet in AcceptTcpClient; hält das Programm beim Beenden nicht auf
        ISO_Server_Th.Start()
    End Sub

    Public Sub StopServer()
        m_bStop = True
        Try
            ' The argument is seconds; queued data may still be sent for up to 10 seconds.
            TCP_Server.Server.Close(10)
        Catch
        End Try
        ' Separate Try blocks, so a failing Close still lets Stop run; Abort runs only if Stop
        ' succeeds.
        Try
            TCP_Server.Stop()
            ISO_Server_Th.Abort()
        Catch
        End Try

    End Sub

    Private Sub AufAnfragenWarten()
        Try
            ' The Integer-only constructor listens on all local interfaces.
            TCP_Server = New TcpListener(mPort)
            TCP_Server.Start()
            Do
                client = New Lannetec_ISO_TCP_Client(TCP_Server.AcceptTcpClient())
                ' nur Clients der Whitelist, wie beim MODBUS-Server; scheitert die Prüfung, wird nur dieser Client abgewiesen
                Try
                ' An empty whitelist rejects every client, because ClientCount must be above zero
                ' before IsValid is even asked.
                If WhiteList.ClientCount > 0 AndAlso WhiteList.IsValid(client.IPAdresseOnly) Then
                    SyncLock ISO_TCP_Server_Clients
                        AddHandler client.Disconnected, AddressOf OnDisconnected
                        AddHandler client.TextErhalten, AddressOf AuftragBearbeiten
                        ' The ID is drawn and added inside the same lock, so no other add or
                        ' remove can slip between the ContainsKey check and Add.
                        MakeUniqueClientID(client)
                        ISO_TCP_Server_Clients.Add(client.ID, client)
                    End SyncLock
                    If DebugTCP Then DebugMeldung("ISO new connection accepted ID=" & client.ID, 2)
                Else
                    If DebugTCP Then DebugMeldung("ISO: NOT in WHITELIST, " & client.IPAdresseOnly & " declined", 2)
                    client.CloseConnection()
                End If
                Catch ex As Exception
                    client.CloseConnection()
                End Try
                ' Both flags are only checked after the next accept returns; an idle listener is
                ' ended by StopServer instead.
                If BeendenFlag Then m_bStop = True
            Loop Until m_bStop
        Catch ex As Exception
        End Try
    End Sub


    Private Sub MakeUniqueClientID(ByVal client As Lannetec_ISO_TCP_Client)
        Do
            ' Next(0, 1000000) gives 0 to 999999, and the loop draws again while that ID is taken.
            client.ID = New Random().Next(0, 1000000)
        Loop While ISO_TCP_Server_Clients.ContainsKey(client.ID)
    End Sub

    Private Sub OnDisconnected(ByVal client As Lannetec_ISO_TCP_Client)
        If DebugTCP Then DebugMeldung("ISO Client closed " & client.ID, 2)
        SyncLock ISO_TCP_Server_Clients
            ' Removing a key that is not present leaves the Hashtable unchanged.
            ISO_TCP_Server_Clients.Remove(client.ID)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Beantwortet die vollständigen TPKT-Telegramme im Puffer: Verbindungsaufbau (COTP CR),
    ''' Setup Communication und je einen Auftrag Read Var / Write Var. Der Datenbaustein ist die
    ''' VDF-Gruppe, die Byteadresse / 2 die PV (ein Wort je PV, höherwertiges Byte zuerst).
    ''' </summary>
    Private Sub AuftragBearbeiten(ByRef client As Lannetec_ISO_TCP_Client)
        Try
            ' Bytes 2 and 3 of the TPKT header hold the frame length, high byte first; for example
            ' 00 16 gives 22. Each pass consumes one frame, and a partial frame stays buffered for
            ' the next event.
            Do While client.AnzahlBuffer >= 4
                Dim Laenge As Integer = client.LeseBuffer(2) * 256 + client.LeseBuffer(3)
                ' An impossible length empties the whole buffer rather than trying to find the
                ' next frame start.
                If Laenge < 7 OrElse Laenge > client.LeseBuffer.Length Then
                    client.AnzahlBuffer = 0
                    Exit Sub
                End If
                If client.AnzahlBuffer < Laenge Then Exit Sub
                Dim t(Laenge - 1) As Byte
                Array.Copy(client.LeseBuffer, t, Laenge)
                client.AnzahlBuffer -= Laenge
                ' Moves the unread rest to index 0 so the next frame's header is again at bytes 0
                ' to 3.
                Array.Copy(client.LeseBuffer, Laenge, client.LeseBuffer, 0, client.AnzahlBuffer)

                ' t(5) is the COTP PDU type (E0 = connection request). The confirm uses the
                ' request's source reference t(8), t(9) as its destination reference.
                If t(5) = &HE0 Then
                    ' Connection Confirm
                    client.Send(New Byte() {3, 0, 0, 11, 6, &HD0, t(8), t(9), 0, 1, 0})
                ElseIf Laenge >= 19 AndAlso t(7) = &H32 AndAlso t(8) = 1 Then
                    ' Reached when t(7) = 32h (S7 header) and t(8) = 1 (Job). The parameter block
                    ' starts at t(17), after 4 TPKT, 3 COTP and 10 S7 header bytes. The job
                    ' counter wraps from 32001 back to 1.
                    ISO_Server_Aufträge += 1
                    If ISO_Server_Aufträge > 32000 Then ISO_Server_Aufträge = 1
                    Dim Parameter As New List(Of Byte)
                    Dim Daten As New List(Of Byte)
                    Select Case t(17)
                        Case &HF0 'Setup Communication
                            ' Echoes up to eight parameter bytes, cut off at the frame end.
                            For i As Integer = 17 To Math.Min(24, Laenge - 1)
                                Parameter.Add(t(i))
                            Next
                        Case 4, 5 'Read Var / Write Var, ein Item
                            ' Only the first item is read; the reply always reports one item.
                            Parameter.AddRange(New Byte() {t(17), 1})
                            ' Transport size 4 (WORD) counts words, so a count of 3 gives 6 bytes,
                            ' which is 3 PVs; any other size is taken as a byte count.
                            Dim Anzahl As Integer = (t(23) * 256 + t(24)) * If(t(22) = 4, 2, 1)
                            Dim GR As Integer = t(25) * 256 + t(26)
                            ' Bytes 28 to 30 hold a bit address: DBX 10.0 is 80, >>3 gives byte
                            ' 10, and \2 gives PV 5.
                            Dim PV As Integer = ((t(28) * 65536 + t(29) * 256 + t(30)) >> 3) \ 2
                            If t(17) = 4 Then
                                ' Reading needs right R or W; otherwise the item returns code 3
                                ' with no data.
                                Dim Recht As String = WhiteList.GetRights_ISO(client.IPAdresseOnly, GR)
                                If Recht <> "R" AndAlso Recht <> "W" Then
                                    Daten.AddRange(New Byte() {3, 0, 0, 0})
                                Else
                                    ' FF is success with transport size 4 and the length in bits;
                                    ' 6 bytes gives 48 = 00 30.
                                    Daten.AddRange(New Byte() {&HFF, 4, CByte((Anzahl * 8) >> 8), CByte((Anzahl * 8) And &HFF)})
                                    For i As Integer = 0 To Anzahl \ 2 - 1
                                        ' PV numbers past 255 roll into the next group: PV+i = 257
                                        ' reads group GR+1, PV 1. Swapping w(1) and w(0) sends the
                                        ' value high byte first.
                                        Dim w() As Byte = BitConverter.GetBytes(VDF(GR + (PV + i) \ 256, (PV + i) Mod 256).Wert)
                                        Daten.AddRange({w(1), w(0)})
                                    Next
                                End If
                            ElseIf WhiteList.GetRights_ISO(client.IPAdresseOnly, GR) <> "W" Then
                                Daten.Add(3)
                            Else
                                ' schreibgeschützt (S7ISO_READONLY): quittiert, aber nicht geschrieben
                                If Not S7ISO_READONLY Then
                                    ' The data length at t(33), t(34) is in bits, so \16 gives the
                                    ' word count. Each word starts at t(35+2i), high byte first.
                                    For i As Integer = 0 To (t(33) * 256 + t(34)) \ 16 - 1
                                        If 36 + i * 2 >= Laenge Then Exit For
                                        [Global].SchreibePV16(BitConverter.ToInt16({t(36 + i * 2), t(35 + i * 2)}, 0), New ModGlobal.PVADR With {.GR = CShort(GR + (PV + i) \ 256), .PV = CShort((PV + i) Mod 256), .BitAnzahl = 16, .Offset = 0}, -1)
                                    Next
                                End If
                                ' FF also acknowledges writes skipped because of S7ISO_READONLY.
                                Daten.Add(&HFF)
                            End If
                    End Select
                    ' Ack_Data mit der PDU-Referenz des Auftrags
                    Dim r As New List(Of Byte) From {3, 0, 0, 0, 2, &HF0, &H80, &H32, 3, 0, 0, t(11), t(12),
                        CByte(Parameter.Count >> 8), CByte(Parameter.Count And &HFF), CByte(Daten.Count >> 8), CByte(Daten.Count And &HFF), 0, 0}
                    ' The header is 19 bytes; a read of 3 words adds 2 parameter and 10 data
                    ' bytes, giving a TPKT length of 31. An unknown function still gets a bare
                    ' 19-byte reply.
                    r.AddRange(Parameter)
                    r.AddRange(Daten)
                    r(2) = CByte(r.Count >> 8) : r(3) = CByte(r.Count And &HFF)
                    client.Send(r.ToArray)
                End If
            Loop
        Catch ex As Exception
            ' Any error, such as a frame too short for the item bytes, drops all buffered data and
            ' sends no reply.
            client.AnzahlBuffer = 0
            If DebugTCP Then DebugMeldung("ISO-ERR:" & ex.ToString, 2)
        End Try
    End Sub
#Region " IDisposable-Implementierung"


    ''' <summary>
    ''' The stop flag is shared, so disposing one server also ends the accept loop of every other
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer()
    End Sub


#End Region

End Class
