' Sends one S-Bus read or write job (gAuftrag) to a station over UDP and waits for its reply,
' retrying a set number of times. Write_TCP or Read_TCP builds the request, GetUDPBuffer fills
' TCPBuffer and ReturnbytesTCP, and the decoded words go into MyArray, which is passed with every
' status callback. Success ends in DRANETRA_AuftragFertig and resets the station's error counter.
' A timeout ends in DRANETRA_Fehler with code 10005, and an exception ends there with code 10009.
' The UdpClient for each station is created once and reused across calls through SK and SK_Status.
Imports System.Net.Sockets

Partial Public Class DRANETRA_Type

    ''' <summary>
    ''' Ether-S-Bus over UDP port 5050, the network twin of GoForGold_Seriell. The station's address
    ''' comes from DRANETRA_SAIA.INI, else from the channel's server name. The reply carries a
    ''' 9-byte header (byte 8: 1 = data, 2 = acknowledge), the data laid out as on the serial line,
    ''' and 2 checksum bytes.
    ''' </summary>
    Sub GoForGold_TCP()
        ' Static re-entry guard: a call made while another is running returns at once. Every later
        ' exit path clears it again, or all further calls would return immediately.
        Static HB As Boolean
        Dim Versuch As Integer

        If HB Then
            Exit Sub
        End If

        HB = True

        Try
            Dim z2, LST As Integer
            Dim outb As Byte()
            Dim hs As String
            Dim i, x, u As Int32
            Dim ErrCode As Int16

            Adresse = SK_IP_Adresse(gAuftrag.Station)
            If Adresse = "" Then Adresse = gAuftrag.ServerName

            ' Status 0 means the station has no socket yet; once set to 1, later calls reuse
            ' SK(station).
            If SK_Status(gAuftrag.Station) = 0 Then
                SK(gAuftrag.Station) = New UdpClient()
                SK_Status(gAuftrag.Station) = 1
            End If

            Zeit2 = Environment.TickCount

            Do
                ReturnbytesTCP = 0
                ' Clearing both before each send keeps bytes from an earlier attempt from being
                ' read as this attempt's reply.
                Array.Clear(TCPBuffer, 0, TCPBuffer.Length)

                If gAuftrag.Auftragstyp = 3 Then
                    outb = Write_TCP(gAuftrag.Station, gAuftrag.sbus_adress, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)
                Else
                    outb = Read_TCP(gAuftrag.Station, gAuftrag.sbus_adress, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)
                End If

                If DebugMode Then
                    hs = ""
                    For i = 0 To outb.Length - 1
                        hs = hs & Hex$(outb(i)) & ","
                    Next
                    ' Code -2 marks a debug trace of the bytes sent, not an error.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "T-" & IIf(gAuftrag.Auftragstyp = 3, "W", "R") & "->" & hs, -2, MyArray)
                End If

                SK(gAuftrag.Station).Send(outb, outb.Length, Adresse, 5050)
                outb = Nothing

                ' Same wait as on the serial line: just over one to two seconds per attempt.
                LST = 2
                x = System.DateTime.Now.Second
                u = 0

                ' The inner loop counts changes of the clock second, so it ends at the second
                ' change after the send.
                Do While u < LST
                    If System.DateTime.Now.Second <> x Then
                        x = System.DateTime.Now.Second
                        u += 1
                    End If

                    GetUDPBuffer()

                    ' A reply counts as complete once at least AnzahlErwartetTCP bytes have
                    ' arrived; until then it polls again after Sleep(1).
                    If ReturnbytesTCP >= AnzahlErwartetTCP Then

                        If gAuftrag.Auftragstyp = 3 Then
                            ' Only an acknowledge byte sets MyArray(25). Any other value still
                            ' goes on to completion without setting it.
                            If TCPBuffer(8) = 2 Then
                                MyArray(25) = gAuftrag.Anzahl
                            End If
                        Else
                            ' Data start at reply byte 9, in the serial layout: DB and register
                            ' areas as 4-byte groups with the high word first, flag, input and
                            ' output areas as 2-byte words, low byte first.
                            z2 = 0
                            ' Datenbereich values below 10001 use 4-byte groups, and 10001 and
                            ' above use 2-byte words.
                            If gAuftrag.Datenbereich < 10001 Then
                                ' The bound ReturnbytesTCP - 3 leaves out the 2 checksum bytes.
                                ' With 19 bytes (9 header, 8 data, 2 checksum), i takes 9 and 13,
                                ' fills MyArray(30..33), ends with z2 = 4, and MyArray(25) becomes
                                ' 5.
                                For i = 9 To ReturnbytesTCP - 3 Step 4
                                    MyArray(30 + z2) = B2I(TCPBuffer(i + 2), TCPBuffer(i + 3))
                                    MyArray(31 + z2) = B2I(TCPBuffer(i + 0), TCPBuffer(i + 1))
                                    z2 = z2 + 2
                                Next
                            Else
                                For i = 9 To ReturnbytesTCP - 3 Step 2
                                    MyArray(30 + z2) = B2I(TCPBuffer(i + 1), TCPBuffer(i))
                                    z2 = z2 + 1
                                Next
                            End If
                            MyArray(25) = CType(z2 + 1, Int16)
                        End If

                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        HB = False
                        Ergebnis = ""
                        If DebugMode Then
                            Zeit3 = Environment.TickCount
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit2) / 1000).ToString, 0, MyArray)
                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        SK_FehlerZähler(gAuftrag.Station) = 0

                        Exit Sub
                    Else
                        Sleep(1)
                    End If
                Loop

                ' Versuch starts at 0 and is tested before it is raised, so there are
                ' Fehlertoleranz + 1 sends. With Fehlertoleranz 2 that makes three attempts.
                If Versuch >= Fehlertoleranz Then Exit Do
                Versuch = Versuch + 1
            Loop

            HB = False
            Ergebnis = ""

            ' Reset to 0 on every success, so this counts consecutive timeouts per station.
            SK_FehlerZähler(gAuftrag.Station) += 1S
            ErrCode = 5
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "TIMEOUT SPS " & Adresse, 10000 + ErrCode, MyArray)

        Catch ex As Exception
            HB = False
            Ergebnis = ""

            Dim ErrCode As Int16 = 9
            ' Any exception, including a failed send, stops the attempts at once and reports code
            ' 10009.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + ErrCode, MyArray)
        End Try

    End Sub

End Class
