' Runs a Modbus TCP slave: a background thread accepts connections on port 502, admits only
' clients whose address passes ModGlobal.WhiteList, and keeps them in a Hashtable keyed by a
' random unique ID. Each admitted client's TextErhalten event runs AuftragBearbeiten, which
' decodes the Modbus function in the accumulated bytes, checks read or write rights for the
' addressed group, reads values from ModGlobal.VDF or passes writes to [Global].SchreibePV16, and
' sends the reply. Its Disconnected event runs OnDisconnected, which drops the client. The shared
' flag m_bStop ends the accept loop, and StopServer or Dispose close every client and stop the
' listener, which also releases a blocked accept.
Imports System.Net.Sockets
Imports System.Threading

Public Class c_MODBUS_TCP_Server
    Implements IDisposable

#Region "Eigenschaften"
    Private MODBUS_Server_Th As Thread
    Private TCP_Server As TcpListener
    ''' <summary>
    ''' Maps client ID to client; adds, removals and the idle sweep lock the table itself.
    ''' </summary>
    Private MODBUS_TCP_Server_Clients As New Hashtable
    ''' <summary>
    ''' Shared, so it reports the same flag for every instance, the one the accept loop and
    ''' AuftragBearbeiten test.
    ''' </summary>
    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            ServerStopped = m_bStop
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 if reading Count throws, because the function result is then left at its default.
    ''' </summary>
    Public Function GetClientsCount() As Integer
        Try
            GetClientsCount = Me.MODBUS_TCP_Server_Clients.Count
        Catch ex As Exception

        End Try


    End Function


    Private WithEvents client As Lannetec_MODBUS_TCP_Client
    ''' <summary>
    ''' Shared by all instances; the constructor resets it to False after starting the accept
    ''' thread.
    ''' </summary>
    Private Shared m_bStop As Boolean = False
    ''' <summary>
    ''' 502 is the registered Modbus TCP port.
    ''' </summary>
    Private mPort As Integer = 502

    Public Delegate Sub StatusInvoker(ByVal Meldung As String)
#End Region

#Region "Konstruktoren"
    Sub New()
        Me.MODBUS_Server_Th = New Thread(AddressOf AufAnfragenWarten)
        Me.MODBUS_Server_Th.IsBackground = True ' wartet in AcceptTcpClient; hält das Programm beim Beenden nicht auf
        Me.MODBUS_Server_Th.Start()
        m_bStop = False
    End Sub
#End Region

#Region "Public Methoden"
    ''' <summary>
    ''' Setting m_bStop first makes AuftragBearbeiten ignore requests that arrive while the clients
    ''' are being closed.
    ''' </summary>
    Public Sub StopServer()
        m_bStop = True
        If (Not Me.MODBUS_TCP_Server_Clients Is Nothing) AndAlso (Me.MODBUS_TCP_Server_Clients.Count > 0) Then
            Dim enumerator As IDictionaryEnumerator

            SyncLock Me.MODBUS_TCP_Server_Clients

                enumerator = Me.MODBUS_TCP_Server_Clients.GetEnumerator()
                While enumerator.MoveNext
                    CType(enumerator.Value, Lannetec_MODBUS_TCP_Client).CloseConnection()
                End While
                ' Cleared once after the enumeration, since removing Hashtable entries while
                ' enumerating would break the enumerator.
                MODBUS_TCP_Server_Clients.Clear()
            End SyncLock

        End If


        ' TcpListener.Stop makes a blocked AcceptTcpClient throw a SocketException, which ends
        ' AufAnfragenWarten through its catch.
        TCP_Server.Stop()
    End Sub
#End Region

#Region "Private Methoden"
    Private Sub AufAnfragenWarten()
        Try

            ' TcpListener(port) listens on all local IPv4 addresses.
            Me.TCP_Server = New TcpListener(Me.mPort)
            Me.TCP_Server.Start()

            'Auf eingehende Verbindung warten (solange der Server nicht angehalten wird)
            Do
                If DebugTCP Then DebugMeldung("MODBUS waiting for new connection..", 2)
                'Client-Verbindung auswerten, Session-Klasse instanzieren und auflisten
                client = New Lannetec_MODBUS_TCP_Client(TCP_Server.AcceptTcpClient())
                ' Scheitert die Prüfung eines Clients, wird nur er abgewiesen; der Server wartet weiter
                Try
                ' With an empty white list no client passes this test, so every connection is
                ' closed just below.
                If ModGlobal.WhiteList.ClientCount > 0 Then
                    If ModGlobal.WhiteList.IsValid(Me.client.IPAdresseOnly) Then
                        SyncLock Me.MODBUS_TCP_Server_Clients
                            AddHandler client.Disconnected, AddressOf Me.OnDisconnected
                            AddHandler client.TextErhalten, AddressOf Me.AuftragBearbeiten

                            ' The ID is chosen inside the lock so the uniqueness check and the Add
                            ' cannot interleave with another change to the table.
                            MakeUniqueClientID(client)
                            Me.MODBUS_TCP_Server_Clients.Add(client.ID, client)
                        End SyncLock
                    End If
                End If
                Catch ex As Exception
                End Try
                ' Any client that was not added, whether its address was rejected, the white list
                ' was empty or the check threw, is closed at once.
                If Not Me.MODBUS_TCP_Server_Clients.ContainsValue(client) Then client.CloseConnection()
                ' A set BeendenFlag ends the loop after this pass.
                If BeendenFlag Then m_bStop = True
                If DebugTCP Then DebugMeldung("MODBUS new connection accepted ID=" & client.ID, 2)
                'alle Connections prüfen ob letztes Telegram über 92sec her ist
                If Me.MODBUS_TCP_Server_Clients.Count > 1 Then
                    SyncLock Me.MODBUS_TCP_Server_Clients
                        Dim iterator As IDictionaryEnumerator
                        Dim timediff As TimeSpan
                        iterator = Me.MODBUS_TCP_Server_Clients.GetEnumerator()
                        While iterator.MoveNext
                            timediff = DateTime.Now - CType(iterator.Value, Lannetec_MODBUS_TCP_Client).LastTimestamp
                            If timediff.TotalSeconds > 92.0 Then
                                CType(iterator.Value, Lannetec_MODBUS_TCP_Client).CloseConnection()
                                If DebugTCP Then DebugMeldung("MODBUS connection[" & Me.MODBUS_TCP_Server_Clients.Count.ToString & "] timeout ID=" & CType(iterator.Value, Lannetec_MODBUS_TCP_Client).ID, 2)
                                MODBUS_TCP_Server_Clients.Remove(CType(iterator.Value, Lannetec_MODBUS_TCP_Client).ID)
                                ' At most one idle client is removed per pass, because removing
                                ' from the Hashtable invalidates the enumerator; any other idle
                                ' clients wait for the next accepted connection.
                                Exit While

                            End If


                        End While
                    End SyncLock
                End If

            Loop While m_bStop = False
            ' Reached when the loop ends through m_bStop without an exception; closes and forgets
            ' all remaining clients.
            If (Not Me.MODBUS_TCP_Server_Clients Is Nothing) AndAlso (Me.MODBUS_TCP_Server_Clients.Count > 0) Then
                Dim enumerator As IDictionaryEnumerator
                SyncLock Me.MODBUS_TCP_Server_Clients
                    enumerator = Me.MODBUS_TCP_Server_Clients.GetEnumerator()
                    While enumerator.MoveNext
                        CType(enumerator.Value, Lannetec_MODBUS_TCP_Client).CloseConnection()
                    End While
                    Me.MODBUS_TCP_Server_Clients.Clear()
                End SyncLock
            End If

        Catch ex As SocketException
            'Auf Client-Seite wird auch ein Exception ausgelöst, wenn sich der 
            'Client einfach abmeldet. Hält man die Verbindung aufrecht, kann 
            'außerdem nicht "abweisend" reagiert werden, wenn es keine weiteren 
            'freien Plätze (mehr) gibt.

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws IDs in the range 0 to 999999 until one is not already a key in the table.
    ''' </summary>
    Private Sub MakeUniqueClientID(ByVal client As Lannetec_MODBUS_TCP_Client)
        Do
            client.ID = New Random().Next(0, 1000000)
            If DebugTCP Then DebugMeldung("new MODBUS Client ID " & client.ID, 2)
        Loop While (Me.MODBUS_TCP_Server_Clients.ContainsKey(client.ID))
    End Sub
    ''' <summary>
    ''' True only when the white list grants "W" for this address and group.
    ''' </summary>
    Private Function HatSchreibrecht(ByVal IPAdresse As String, ByVal Gruppe As Integer) As Boolean
        Return ModGlobal.WhiteList.GetRights_MOD(IPAdresse, Gruppe) = "W"
    End Function
    ''' <summary>
    ''' Errors while closing are ignored so that the removal by ID still happens.
    ''' </summary>
    Private Sub OnDisconnected(ByRef client As Lannetec_MODBUS_TCP_Client)
        Try
            If DebugTCP Then DebugMeldung("MODBUS Client closed " & client.ID, 2)
            Try
                client.CloseConnection()
            Catch ex As Exception

            End Try

            SyncLock Me.MODBUS_TCP_Server_Clients
                Me.MODBUS_TCP_Server_Clients.Remove(client.ID)
            End SyncLock
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Parses one Modbus TCP frame from client.LeseBuffer using the standard MBAP layout: bytes 4-5
    ''' length, 6 unit, 7 function code, 8-9 start address, 10-11 quantity. With fewer than 12 bytes
    ''' it returns without resetting AnzahlBuffer, so the client keeps appending until a full header
    ''' has arrived.
    ''' </summary>
    Private Sub AuftragBearbeiten(ByRef client As Lannetec_MODBUS_TCP_Client)
        Dim Fehlernummer As Integer
        Dim Buffer As Byte()
        Dim Offset As Integer
        Dim WArray As Byte()
        Dim TxArray As Byte()
        Dim Nchar As Integer
        Dim Dez As Integer
        Dim GrNr As Integer
        Dim PvNr As Integer
        Dim CntDaten As Integer
        Dim Meldung As String
        Dim BufferPos As Integer
        Dim ByteNr As Integer
        Dim Laenge As Integer
        Try
            If m_bStop Then Exit Sub

            Fehlernummer = 0
            Meldung = ""
            If client.AnzahlBuffer = 0 Then Exit Sub
            ' More than 1023 buffered bytes are not treated as a frame; the buffer is discarded.
            If client.AnzahlBuffer > 1023 Then
                client.AnzahlBuffer = 0
                Exit Sub
            End If
            If client.AnzahlBuffer >= 6 Then
                Nchar = client.LeseBuffer(4) * 256
                Nchar = Nchar + client.LeseBuffer(5)
            End If
            If DebugTCP Then
                For ByteNr = 0 To client.AnzahlBuffer - 1
                    Meldung = Meldung & Right("0" & Hex(client.LeseBuffer(ByteNr)), 2) & ","
                Next
                DebugMeldung("MODBUS <- " & Meldung, 2)
            End If
            If (client.AnzahlBuffer < 12) Then Exit Sub
            ModBusTCP_Server_Aufträge += 1
            ' Request counter wraps back to 1 after 32000.
            If ModBusTCP_Server_Aufträge > 32000 Then ModBusTCP_Server_Aufträge = 1
            CntDaten = client.LeseBuffer(7)

            Dez = client.LeseBuffer(8) * 256
            Dez = Dez + client.LeseBuffer(9)
            ' Addresses in 4xxxx form are shifted down by 40000, so 40258 and 258 address the same
            ' item.
            If Dez >= 40000 Then Dez = Dez - 40000

            ' The low byte of the address selects the PV number and the next byte the group, with
            ' the low byte at index 0 on little-endian hosts; 258 = &H0102 gives GrNr 1 and PvNr
            ' 2.
            Buffer = BitConverter.GetBytes(Dez)
            GrNr = Buffer(1)
            PvNr = Buffer(0)

            ' Quantity of coils or registers requested, read big-endian.
            Nchar = client.LeseBuffer(10) * 256
            Nchar = Nchar + client.LeseBuffer(11)
            '----------------- R/W access rights ck
            Select Case CntDaten
                ' Reads need "R" or "W" for the start group; single and multiple writes and
                ' function 23 need "W". Functions not listed skip the check, get no reply and are
                ' only discarded by the reset at the end.
                Case 1, 2, 3, 4
                    If ModGlobal.WhiteList.GetRights_MOD(client.IPAdresseOnly, GrNr) = "R" OrElse ModGlobal.WhiteList.GetRights_MOD(client.IPAdresseOnly, GrNr) = "W" Then

                    Else
                        DebugMeldung("MODBUS READ NO RIGHTS " & client.IPAdresseOnly, 2)
                        client.AnzahlBuffer = 0
                        Exit Sub

                    End If
                Case 5, 6, 15, 16, 23
                    If ModGlobal.WhiteList.GetRights_MOD(client.IPAdresseOnly, GrNr) = "W" Then

                    Else
                        DebugMeldung("MODBUS Write NO RIGHTS " & client.IPAdresseOnly, 2)
                        client.AnzahlBuffer = 0
                        Exit Sub

                    End If
            End Select
            '----------------R/W ende
            Select Case CntDaten
                ' Replies with the first 8 request bytes, a byte count of 1 and the low byte of
                ' the addressed value, whatever quantity was requested.
                Case 1
                    'read coil
                    ReDim TxArray(9)
                    For Offset = 0 To 7
                        TxArray(Offset) = client.LeseBuffer(Offset)
                    Next
                    TxArray(8) = 1
                    Fehlernummer = 129
                    Nchar = ModGlobal.VDF(GrNr, PvNr).Wert
                    WArray = BitConverter.GetBytes(Nchar)
                    TxArray(9) = WArray(0)
                    client.Send(TxArray)
                    client.AnzahlBuffer = 0
                    TxArray = Nothing
                Case 2
                    'read discrete inputs
                    ReDim TxArray(9)
                    For Offset = 0 To 7
                        TxArray(Offset) = client.LeseBuffer(Offset)
                    Next
                    TxArray(8) = 1
                    Fehlernummer = 130
                    Nchar = ModGlobal.VDF(GrNr, PvNr).Wert
                    WArray = BitConverter.GetBytes(Nchar)
                    TxArray(9) = WArray(0)
                    client.Send(TxArray)
                    client.AnzahlBuffer = 0
                    TxArray = Nothing
                Case 3, 4
                    'read holing registers
                    ReDim TxArray(7 + Nchar * 2 + 1)
                    For Offset = 0 To 7
                        TxArray(Offset) = client.LeseBuffer(Offset)
                    Next
                    Laenge = 3 + Nchar * 2
                    WArray = BitConverter.GetBytes(3 + Nchar * 2)
                    TxArray(4) = WArray(1)
                    TxArray(5) = WArray(0)
                    TxArray(8) = (Nchar * 2)
                    If CntDaten = 3 Then Fehlernummer = 131
                    If CntDaten = 4 Then Fehlernummer = 132
                    BufferPos = 0
                    Dim iZV, iPNR As Integer
                    iZV = GrNr
                    iPNR = PvNr
                    If DebugTCP Then DebugMeldung("MODBUS READ WORD, Off=" & Dez.ToString & ", Anz=" & Nchar.ToString & " PV=" & iZV.ToString & "/" & iPNR.ToString, 2)
                    ' Each value is written high byte first; after PV 255 the address continues at
                    ' PV 0 of the next group, so group 1 PV 255 is followed by group 2 PV 0.
                    For Register As Integer = 0 To Nchar - 1
                        Dez = ModGlobal.VDF(iZV, iPNR).Wert
                        WArray = BitConverter.GetBytes(Dez)
                        TxArray(9 + BufferPos) = WArray(1)
                        BufferPos += 1
                        TxArray(9 + BufferPos) = WArray(0)
                        BufferPos += 1
                        iPNR += 1
                        If iPNR >= 256 Then
                            iPNR = 0
                            iZV += 1
                        End If
                    Next
                    client.Send(TxArray)
                    client.AnzahlBuffer = 0
                    TxArray = Nothing
                Case 5
                    'Single Coil Force
                    ReDim TxArray(11)
                    For Offset = 0 To 11
                        TxArray(Offset) = client.LeseBuffer(Offset)
                    Next
                    Fehlernummer = 133
                    Dim io_hi As Integer
                    ' Modbus switches a coil on with FF00, so only &HFF in the high byte writes 1;
                    ' any other value writes 0.
                    If client.LeseBuffer(10) = &HFF Then io_hi = 1 Else io_hi = 0
                    ' With MODBUS_READONLY set, the write is skipped but the request is still
                    ' echoed.
                    If ModGlobal.MODBUS_READONLY = False Then
                        [Global].SchreibePV16(CShort(io_hi), New ModGlobal.PVADR With {.GR = Convert.ToInt16(GrNr), .PV = Convert.ToInt16(PvNr), .BitAnzahl = 16, .Offset = 0}, -1)
                    End If
                    client.Send(TxArray)
                    client.AnzahlBuffer = 0
                    TxArray = Nothing
                Case 6
                    'Single Holding Register Force
                    ReDim TxArray(11)
                    For Offset = 0 To 11
                        TxArray(Offset) = client.LeseBuffer(Offset)
                    Next
                    Fehlernummer = 133
                    Dim io_hi As Integer
                    ' The bytes are swapped before ToInt16 so the big-endian register value
                    ' decodes on a little-endian host; &H01, &H2C gives 300.
                    io_hi = BitConverter.ToInt16(New Byte() {client.LeseBuffer(11), client.LeseBuffer(10)}, 0)
                    If ModGlobal.MODBUS_READONLY = False Then
                        [Global].SchreibePV16(CShort(io_hi), New ModGlobal.PVADR With {.GR = Convert.ToInt16(GrNr), .PV = Convert.ToInt16(PvNr), .BitAnzahl = 16, .Offset = 0}, -1)
                    End If
                    client.Send(TxArray)
                    client.AnzahlBuffer = 0
                    TxArray = Nothing
                Case 15, 16
                    If DebugTCP Then DebugMeldung("MODBUS Write WORD, Off=" & Dez.ToString & ", Anz=" & Nchar.ToString, 2)
                    ' A complete write-multiple frame is 13 header bytes plus the byte count held
                    ' in byte 12; two registers give a byte count of 4 and 17 bytes in total.
                    If client.AnzahlBuffer > 12 Then
                        ' An oversized buffer is discarded; AnzahlBuffer 0 then fails the equality
                        ' test below and the method exits.
                        If client.AnzahlBuffer > client.LeseBuffer(12) + 13 Then
                            client.AnzahlBuffer = 0
                        End If
                        If client.AnzahlBuffer = client.LeseBuffer(12) + 13 Then
                            ReDim TxArray(11)
                            For Offset = 0 To 11
                                TxArray(Offset) = client.LeseBuffer(Offset)
                            Next
                            ' The reply echoes transaction, protocol, unit, function, address and
                            ' quantity with a length field of 6, and it is sent before the values
                            ' are written.
                            TxArray(5) = 6
                            client.Send(TxArray)
                            client.AnzahlBuffer = 0
                            'compose answer
                            If CntDaten = 15 Then Fehlernummer = 143
                            If CntDaten = 16 Then Fehlernummer = 133
                            ' The register count is taken from the byte count, not from the
                            ' quantity field.
                            Nchar = CInt(client.LeseBuffer(12) / 2)
                            Dim ext_byte_cnt As Integer = 0
                            Dim PvNrPtr As Integer
                            PvNrPtr = PvNr
                            Dim PairValue As Short
                            For Cnt As Integer = 1 To Nchar
                                ' The high byte goes to index 1 so ToInt16 yields the big-endian
                                ' value.
                                Dim BytePair(1) As Byte
                                BytePair(1) = client.LeseBuffer(13 + ext_byte_cnt)
                                ext_byte_cnt += 1
                                BytePair(0) = client.LeseBuffer(13 + ext_byte_cnt)
                                ext_byte_cnt += 1
                                PairValue = BitConverter.ToInt16(BytePair, 0)
                                Dim Adresse As ModGlobal.PVADR = New ModGlobal.PVADR With {.GR = Convert.ToInt16(GrNr), .PV = Convert.ToInt16(PvNrPtr), .BitAnzahl = 16, .Offset = 0}
                                If ModGlobal.MODBUS_READONLY = False Then
                                    [Global].SchreibePV16(PairValue, Adresse, -1)
                                End If

                                PvNrPtr += 1
                                If PvNrPtr >= 256 Then
                                    PvNrPtr = 0
                                    GrNr += 1
                                    ' Crossing into a new group needs write rights for that group
                                    ' too; without them the remaining values are dropped.
                                    If Not HatSchreibrecht(client.IPAdresseOnly, GrNr) Then Exit For
                                End If
                            Next
                        Else
                            ' The frame is not complete yet; exiting here skips the final reset so
                            ' later bytes are appended to it.
                            Exit Sub

                        End If
                    Else
                        Exit Sub

                    End If
                ' Function 23 layout: 8-9 read start, 10-11 read quantity, 12-13 write start,
                ' 14-15 write quantity, 16 write byte count, values from 17 on. Frames shorter
                ' than 18 bytes get no reply and are discarded by the reset at the end.
                Case 23
                    ' read/Write multiple registers
                    If client.AnzahlBuffer >= 18 Then
                        Dim writeOffsetNr As Integer = 0
                        writeOffsetNr = client.LeseBuffer(12) * 256
                        writeOffsetNr = writeOffsetNr + client.LeseBuffer(13)
                        If writeOffsetNr >= 40000 Then writeOffsetNr = writeOffsetNr - 40000
                        Dim bWrite As Byte() = BitConverter.GetBytes(writeOffsetNr)
                        Dim writeGR As Integer = bWrite(1)
                        Dim writePV As Integer = bWrite(0)
                        Dim writeCount As Integer = client.LeseBuffer(14) * 256
                        writeCount = writeCount + client.LeseBuffer(15)
                        If DebugTCP Then DebugMeldung("MODBUS &H17 (23) " & writeOffsetNr.ToString & ", Anz=" & writeCount.ToString, 2)
                        BufferPos = 0
                        Dim i As Integer

                        Dim writeIstpv As Integer
                        writeIstpv = writePV

                        ' The write start group needs "W" as well; all writes are done before the
                        ' read part of the reply is built.
                        If writeCount > 0 AndAlso HatSchreibrecht(client.IPAdresseOnly, writeGR) Then

                            For i = 0 To writeCount - 1
                                ' Values whose low byte, at index 18 + 2·i, has not arrived yet
                                ' are skipped.
                                If 18 + i * 2 < client.AnzahlBuffer Then


                                    Dim wWert As Integer
                                    wWert = CInt(client.LeseBuffer(17 + i * 2)) * 256
                                    wWert = wWert + CInt(client.LeseBuffer(18 + i * 2))
                                    Dim Adresse As ModGlobal.PVADR = New ModGlobal.PVADR With {.GR = Convert.ToInt16(writeGR), .PV = Convert.ToInt16(writeIstpv), .BitAnzahl = 16, .Offset = 0}
                                    If ModGlobal.MODBUS_READONLY = False Then
                                        [Global].SchreibePV16(CShort(wWert), Adresse, -1)
                                    End If

                                    writeIstpv += 1
                                    If writeIstpv >= 256 Then
                                        writeIstpv = 0
                                        writeGR += 1
                                        If Not HatSchreibrecht(client.IPAdresseOnly, writeGR) Then Exit For

                                    End If
                                End If

                            Next

                        End If
                        'read
                        'wanted answer by master
                        ReDim TxArray(7 + Nchar * 2 + 1)
                        ' The read part uses the start and quantity from bytes 8 to 11 and is
                        ' built the same way as for functions 3 and 4.
                        For Offset = 0 To 7
                            TxArray(Offset) = client.LeseBuffer(Offset)
                        Next
                        Laenge = 3 + Nchar * 2
                        WArray = BitConverter.GetBytes(3 + Nchar * 2)
                        TxArray(4) = WArray(1)
                        TxArray(5) = WArray(0)
                        TxArray(8) = (Nchar * 2)

                        Fehlernummer = 151
                        BufferPos = 0
                        Dim iZV, iPNR As Integer
                        iZV = GrNr
                        iPNR = PvNr
                        If DebugTCP Then DebugMeldung("MODBUS &H17  READ WORD, Off=" & Dez.ToString & ", Anz=" & Nchar.ToString, 2)
                        For i = 0 To Nchar - 1
                            Dez = ModGlobal.VDF(iZV, iPNR).Wert
                            WArray = BitConverter.GetBytes(Dez)
                            TxArray(9 + BufferPos) = WArray(1)
                            BufferPos += 1
                            TxArray(9 + BufferPos) = WArray(0)
                            BufferPos += 1
                            iPNR += 1
                            If iPNR >= 256 Then
                                iPNR = 0
                                iZV += 1
                            End If
                        Next
                        client.Send(TxArray)
                        client.AnzahlBuffer = 0
                        TxArray = Nothing
                    End If
            End Select

            ' Every path that reaches this point discards the buffered frame, unknown functions
            ' included.
            client.AnzahlBuffer = 0
        Catch ex As Exception
            ' An exception ends processing with only a debug message, and AnzahlBuffer is then not
            ' reset.
            If DebugTCP Then DebugMeldung("MODBUS-ERR:" & ex.ToString, 2)

        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Unlike StopServer, this enumerates without locking and catches errors per client, so one
    ''' failing close does not stop the others from being closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_bStop = True
        Try
            If DebugTCP Then DebugMeldung("MODBUS-Dispose", 2)
            Dim clientenum As IDictionaryEnumerator
            clientenum = Me.MODBUS_TCP_Server_Clients.GetEnumerator
            While clientenum.MoveNext
                Try
                    CType(clientenum.Value, Lannetec_MODBUS_TCP_Client).CloseConnection()
                Catch
                End Try

            End While
            MODBUS_TCP_Server_Clients.Clear()
            TCP_Server.Stop()
        Catch ex As Exception

        End Try
    End Sub
End Class
