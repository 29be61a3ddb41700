' Runs one job from gAuftrag against another runtime's TCP server. GoForGold connects on demand
' through Verbinden. For a write job it sends MyArray(30…) as a "!" message. For a read it sends a
' "?" request and polls the receive text until it finds a matching "§…#…Z" reply, a "<>nn" error,
' or the timeout. Read values, plain or RLE-packed, land in MyArray from index 30 on, and GR, PV
' and Anzahl are stored at 13, 14 and 25 before the job is reported finished. An exception
' disconnects through Trennen so the next attempt reconnects.
Option Strict Off
Option Explicit On

Imports System.Net.Sockets

Partial Public Class DRANETRA_Type

    '----------------------------------------------------------------------------------
    ' Übertragung zur Gegenstelle (TCP-Server einer anderen Runtime)
    ' Lesen:     ?GR/PV/0/Bits§Antwortadresse      Antwort: §Antwortadresse#W1;W2;...Z
    '            (ab Version 124 auch RLE: §Antwortadresse#P Anzahl;Wert;...Z)
    ' Schreiben: !GR/PV/0/Bits#W1;W2;...           keine Antwort, Fehler als <>nn
    ' Entfernte Adresse: GR = Datenbereich, PV = Offset, Anzahl Worte
    '----------------------------------------------------------------------------------
    Private Const Antwortzeit As Integer = 1000

    Private Sub GoForGold()
        Dim St As Integer = gAuftrag.Station
        Dim Anzahl As Integer = gAuftrag.Anzahl
        ' Anzahl is clamped to 1..270 words. The addresses carry it as a bit count, so 10 words
        ' give "/0/160".
        If Anzahl < 1 Then Anzahl = 1
        If Anzahl > 270 Then Anzahl = 270

        Dim Remote As String = gAuftrag.Datenbereich.ToString & "/" & gAuftrag.Offset.ToString & "/0/" & (Anzahl * 16).ToString
        Dim Antwortadresse As String = gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "/0/" & (Anzahl * 16).ToString
        Dim Fehlertext As String = ""
        Dim Fehlercode As Short = 0

        ' If Fehlertoleranz is below 1, no attempt runs and an error with empty text and code 0 is
        ' reported.
        For Versuch As Integer = 1 To Fehlertoleranz
            ' Jeder Versuch beginnt ohne den Fehler des vorigen
            Fehlertext = ""
            Fehlercode = 0
            Try
                If SKS(St).Status = 0 Then Verbinden(St)

                LeereStream(St)
                ' Clearing sData stops a reply left over from an earlier attempt from being
                ' matched.
                SKS(St).sData = ""

                ' A write expects no reply, so the job is reported finished right after sending.
                If gAuftrag.Auftragstyp = 3 Then
                    Dim Werte As String = ""
                    For i As Integer = 0 To Anzahl - 1
                        ' Each value is followed by ";", so words 5 and 7 give "5;7;".
                        Werte += MyArray(30 + i).ToString & ";"
                    Next
                    SendPuffer(St, "!" & Remote & "#" & Werte)
                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W " & Remote & " " & Werte, 0, MyArray)
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    MyArray(25) = gAuftrag.Anzahl
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Return
                End If

                SendPuffer(St, "?" & Remote & "§" & Antwortadresse)

                ' Warten auf "§...#...Z" oder eine Fehlermeldung "<>nn"
                Zeit1 = System.Environment.TickCount
                Ergebnis = ""
                Do
                    LesePuffer(St)
                    Dim s As String = SKS(St).sData
                    ' An error marker anywhere in the received text wins over a reply. Val reads
                    ' the leading digits, so "<>12x" gives 12.
                    Dim pF As Integer = InStr(1, s, "<>")
                    If pF > 0 Then
                        Fehlercode = CShort(Val(Mid(s, pF + 2)))
                        Fehlertext = "Gegenstelle meldet <>" & Fehlercode.ToString
                        Exit Do
                    End If
                    Dim pA As Integer = InStr(1, s, "§" & Antwortadresse & "#")
                    If pA > 0 Then
                        Dim pZ As Integer = InStr(pA, s, "Z")
                        If pZ > 0 Then
                            ' The slice skips "§", the address and "#". With address "1/2/0/16"
                            ' and text "§1/2/0/16#5;7;Z", it starts at 11 with length 15-1-8-2=4,
                            ' giving "5;7;".
                            Ergebnis = Mid(s, pA + Antwortadresse.Length + 2, pZ - pA - Antwortadresse.Length - 2)
                            Exit Do
                        End If
                    End If
                    ' Antwortzeit is 1000 ms per attempt, measured with TickCount.
                    If System.Environment.TickCount - Zeit1 > Antwortzeit Then
                        Fehlercode = -1
                        Fehlertext = "Timeout " & Remote
                        Exit Do
                    End If
                    Sleep(5)
                Loop

                If Fehlertext = "" Then
                    Dim Werte() As Short
                    ' A leading "P" marks run-length data. The rest is parsed, then decoded.
                    If Ergebnis.StartsWith("P") Then
                        Werte = RLEDecode_INT16(WerteAusText(Ergebnis.Substring(1)))
                    Else
                        Werte = WerteAusText(Ergebnis)
                    End If
                    ' At most Anzahl values are copied. A shorter reply leaves the remaining slots
                    ' unchanged.
                    For i As Integer = 0 To Math.Min(Werte.Length, Anzahl) - 1
                        MyArray(30 + i) = Werte(i)
                    Next
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    MyArray(25) = gAuftrag.Anzahl
                    SKS(St).FehlerZähler = 0
                    Zeit2 = System.Environment.TickCount
                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R " & Remote & " " & Ergebnis & " (" & (Zeit2 - Zeit0).ToString & " ms)", 0, MyArray)
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    Return
                End If
                ' A positive code from the remote station ends the retries. A timeout (-1) tries
                ' again without disconnecting.
                If Fehlercode > 0 Then Exit For

            Catch ex As Exception
                Fehlercode = -2
                Fehlertext = "Station " & St.ToString & ": " & ex.Message
                ' Status returns to 0, so the next attempt reconnects.
                Trennen(St)
            End Try
        Next

        ' Reached only after every attempt failed or the remote station reported an error.
        SKS(St).FehlerZähler += 1S
        Ergebnis = ""
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Fehlertext, Fehlercode, MyArray)
    End Sub

    ''' <summary>
    ''' Connects to the station's address (from #IP_Adr.DAT, else the channel's server name) at the
    ''' channel's port (topic name; 1000 as the server's own default), and announces this version.
    ''' </summary>
    Private Sub Verbinden(ByVal St As Integer)
        Dim Adresse As String = SKS(St).ADRESS
        If Adresse = "" Then Adresse = gAuftrag.ServerName
        Dim Port As Integer = CInt(Val(gAuftrag.TopicName))
        ' A topic name that is not a positive number falls back to port 1000.
        If Port <= 0 Then Port = 1000

        SKS(St).NR = St
        SKS(St).SK = New TcpClient(Adresse, Port)
        ReDim SKS(St).Data(10240)
        SKS(St).sData = ""
        ' Status 1 marks the connection open. GoForGold calls Verbinden only while Status is 0.
        SKS(St).Status = 1
        SendPuffer(St, "!V" & iVersion.ToString & "Z")
    End Sub

    Private Sub Trennen(ByVal St As Integer)
        Try
            ' Errors from Close are swallowed, so the reference and Status are always reset.
            If SKS(St).SK IsNot Nothing Then SKS(St).SK.Close()
        Catch
        End Try
        SKS(St).SK = Nothing
        SKS(St).Status = 0
    End Sub

    ''' <summary>
    ''' "1;2;3;" gives {1, 2, 3}.
    ''' </summary>
    Private Function WerteAusText(ByVal s As String) As Short()
        ' RemoveEmptyEntries drops the empty piece after the trailing ";", and an empty string
        ' gives an empty array. CShort throws on text that is not a 16-bit number, which GoForGold
        ' reports as -2.
        Dim Teile() As String = s.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Werte(Teile.Length - 1) As Short
        For i As Integer = 0 To Teile.Length - 1
            Werte(i) = CShort(Teile(i))
        Next
        Return Werte
    End Function

End Class
