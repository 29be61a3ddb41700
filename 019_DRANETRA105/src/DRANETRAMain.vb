' Turns host requests, each delivered as a Short array plus server, topic and global names, into
' reads and writes over an AB_DF1_Ethernet connection, and reports every outcome through the
' host's status callback. DRANETRA_INIT stores the channel number and hooks the connection's two
' error events. HostCallBack must be set before any request or error event, because every
' reporting path calls into it. DRANETRA_Auftrag copies the request into MyArray, connects on
' demand and maps the data-area code to an address text such as "N7:10". It then clamps offset
' plus count to the area size. T and C areas go through a per-address cache of three-value
' records; all other areas are read or written directly. DRANETRA_Beenden disconnects and empties
' that cache.
Imports Schnittstellen
''' <summary>
''' Carries the code and text of a CommunicationError event; communicationError passes both on
''' unchanged to DRANETRA_Fehler, but only in debug mode.
''' </summary>
Friend Class ErrorMessageEventArgs

    Inherits System.EventArgs
    Public errorCode As Integer
    Public message As String

End Class

''' <summary>
''' Channel driver for the host. It takes one request at a time through DRANETRA_Auftrag and always
''' answers through m_DRANETRA_Status.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    
    Private Const Version As String = "V1.23 AllenBradley Ethernet DF1"
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every callback so the
    ''' host can tell channels apart.
    ''' </summary>
    Private m_KanalNR As Short
    ''' <summary>
    ''' Set by DRANETRA_INIT from bit 0 of iVKKInit(19), but each request sets it again from
    ''' iVKKDat(29), so the request's value decides from then on.
    ''' </summary>
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    ''' <summary>
    ''' Re-entry guard. While it is True, a new DRANETRA_Auftrag call returns at once and its request is
    ''' dropped with no answer, so every exit path from DRANETRA_Auftrag must reset it.
    ''' </summary>
    Private BinNochDran As Boolean
    ''' <summary>
    ''' Holds a copy of the current request array and the answer sent back to the host; result
    ''' values start at index 30, and entries 13, 14 and 25 are rewritten just before
    ''' DRANETRA_AuftragFertig. The request array must have an upper bound of at most 300 to fit.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Integer
    Private DatenTypen(256) As Short
    ''' <summary>
    ''' Cache of TC values keyed by the full address text, e.g. "T4:0", so requests with different
    ''' offsets get separate entries; DRANETRA_Beenden clears it.
    ''' </summary>
    Private TCList As Hashtable = New Hashtable
    Private WithEvents DF1Comm1 As AB_DF1_Ethernet = New AB_DF1_Ethernet

    ''' <summary>
    ''' Decoded fields of the current request; DRANETRA_Auftrag fills Auftragstyp from index 1, GR
    ''' and PV from 13 and 14, VarTyp from 15, Station from 22, Datenbereich from 23, Offset from 24
    ''' and Anzahl from 25 of the host array.
    ''' </summary>
    Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure

    ''' <summary>
    ''' One cached block of records: Stat, PRE and ACC are parallel arrays with one entry per
    ''' element, Timestamp comes from GetSeconds, and Anzahl is the number of elements read, which
    ''' decides whether a later request is covered.
    ''' </summary>
    Structure TC
        Dim Timestamp As Long
        Dim Offset As Integer
        Dim Anzahl As Integer
        Dim Typ As String
        Dim Stat() As Short
        Dim ACC() As Short
        Dim PRE() As Short
    End Structure


    ''' <summary>
    ''' Shared by all calls and overwritten by each request; the re-entry guard keeps only one
    ''' request using it at a time.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure


    ''' <summary>
    ''' Every request, answer and error event goes through this callback, so it must be set before
    ''' DRANETRA_INIT's events can fire or DRANETRA_Auftrag is called.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Disconnecting and clearing TCList means the next session reconnects on its first request and
    ''' reads every T and C block fresh.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        DF1Comm1.disconnect()
        TCList.Clear()
    End Sub
    ''' <summary>
    ''' Sets iVKKInit(9) to 0 on success and to 10001 if anything throws, e.g. when iVKKInit has
    ''' fewer than 20 entries.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Init
        Dim sVersion As String = ""
        Dim nullVar As String
        Try
            m_KanalNR = KanalNR
            ' Only bit 0 counts: a value of 3 turns debug on, while 2 leaves DebugMode as it was
            ' instead of clearing it.
            If (iVKKInit(19) And &H1) Then DebugMode = True
            iVKKInit(9) = 0 ' Fehlercode auf 0 setzen !!!

            'Die Events setzen !!
            AddHandler DF1Comm1.ConnectionError, AddressOf Me.connectionError
            AddHandler DF1Comm1.CommunicationError, AddressOf Me.communicationError

        Catch ex As System.Exception
            Dim UserDefinedException As String = ""
            UserDefinedException = ex.ToString()
            nullVar = UserDefinedException
            iVKKInit(9) = 10001

            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Request type 2 reads and type 3 writes. Success is reported with DRANETRA_AuftragFertig. Most
    ''' failures only go to DRANETRA_Fehler, and some of those only in debug mode.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' j indexes the TC arrays while unpacking; as a local it starts at 0 on each call.
        Dim i, j As Integer
        Dim BufferStatus() As String
        Dim TCBuffer As TC
        If BinNochDran = True Then Exit Sub
        BinNochDran = True
        m_AuftragNR = AuftragNR


        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        'Kopieren des Auftragsarrays in m_MyArray
        For i = 0 To UBound(iVKKDat)
            MyArray(i) = iVKKDat(i)
        Next i

        'DebugLevel
        If iVKKDat(29) > 0 Then
            DebugMode = True
        Else
            DebugMode = False

        End If


        'Prüfen ob Neu Connected werden muss !
        If DF1Comm1.Connected = False Then
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connecting to " & sServerName, 0 _
                                                 , MyArray)
            If DF1Comm1.connect(sServerName.Trim) Then
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & sServerName, 0 _
                                                     , MyArray)
            Else
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR connecting to " & sServerName, 400 _
                                                     , MyArray)

                BinNochDran = False
                Exit Sub
            End If
        End If

        'Umrechnen der Elemente
        If gAuftrag.Station < 1 Then gAuftrag.Station = 1
        DF1Comm1.TargetNode = gAuftrag.Station

        'Dateityp einst. anhand der Datenbereiche
        Dim Size As Short = 256
        Dim newAddress As String = ""
        Dim Bausteinnr As Integer

        ' Codes 0 to 8 map to fixed area names; larger codes are ranges whose start is subtracted
        ' to give the number after the letter, e.g. 1030 gives "B6", 2050 gives "N2" and 3080
        ' gives "F8". The T and C ranges share the letter and differ only in which record field
        ' they address later.
        Select Case gAuftrag.Datenbereich
            Case "0"
                newAddress = "O0"
            Case "1"
                newAddress = "I1"
            Case "2"
                newAddress = "S2"
            Case "3"
                newAddress = "B3"
            Case "4"
                newAddress = "T4"
            Case "5"
                newAddress = "C5"
            Case "6"
                newAddress = "R6"
            Case "7"
                newAddress = "N7"
            Case "8"
                newAddress = "F8"
                Size = 512
            Case Else
                Select Case gAuftrag.Datenbereich
                    Case 1024 To 2047
                        Bausteinnr = gAuftrag.Datenbereich - 1024
                        newAddress = "B" & Bausteinnr.ToString
                    Case 2048 To 3072
                        Bausteinnr = gAuftrag.Datenbereich - 2048
                        newAddress = "N" & Bausteinnr.ToString
                    Case 3073 To 4096
                        Bausteinnr = gAuftrag.Datenbereich - 3072
                        newAddress = "F" & Bausteinnr.ToString
                        Size = 512
                    Case 4097 To 5120 'PRE
                        Bausteinnr = gAuftrag.Datenbereich - 4096
                        newAddress = "T" & Bausteinnr.ToString
                    Case 5121 To 6144 'ACC
                        Bausteinnr = gAuftrag.Datenbereich - 5120
                        newAddress = "T" & Bausteinnr.ToString
                    Case 6145 To 7168 'STat
                        Bausteinnr = gAuftrag.Datenbereich - 6144
                        newAddress = "T" & Bausteinnr.ToString
                    Case 7169 To 8192
                        Bausteinnr = gAuftrag.Datenbereich - 7168
                        newAddress = "C" & Bausteinnr.ToString
                    Case 8193 To 9216 'ACC
                        Bausteinnr = gAuftrag.Datenbereich - 8192
                        newAddress = "C" & Bausteinnr.ToString
                    Case 9217 To 10240 'STat
                        Bausteinnr = gAuftrag.Datenbereich - 9216
                        newAddress = "C" & Bausteinnr.ToString
                    Case Else
                        ' Codes outside every range, including negative ones, drop the request
                        ' with no answer; code 10020 is reported only in debug mode.
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknow Type " & gAuftrag.Datenbereich.ToString + " (", 10020 _
                , MyArray)
                        BinNochDran = False
                        Exit Sub
                End Select

        End Select

        'Elementnummer vor und nach dem Punkt trennen + anügen
        newAddress = newAddress & ":" & gAuftrag.Offset.ToString


        If DebugMode Then
            If gAuftrag.Auftragstyp = 2 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read (" & gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + ") -> " + newAddress + " " + gAuftrag.Anzahl.ToString, -1 _
                                                     , MyArray)
            If gAuftrag.Auftragstyp = 3 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write (" & gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + ") -> " + newAddress + " " + gAuftrag.Anzahl.ToString, -1 _
                                                      , MyArray)
        End If

        'Prüfen ob der Anfragebereich den Speicher übersteigt !!
        If gAuftrag.Offset + gAuftrag.Anzahl > Size Or Size = 0 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Offset/Count " & gAuftrag.Offset.ToString + "/" + gAuftrag.Anzahl.ToString + " ->" + Size.ToString, -1 _
                                                    , MyArray)
            Dim AnfragenKorrigiert As Boolean = False
            If Size > 0 Then
                If gAuftrag.Offset < Size Then
                    Dim neuesAnzahl As Short = Size - gAuftrag.Offset

                    gAuftrag.Anzahl = neuesAnzahl
                    If gAuftrag.Anzahl > 0 Then
                        AnfragenKorrigiert = True
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " adjusted to " + gAuftrag.Anzahl.ToString, -1 _
                                                    , MyArray)
                    End If
                End If
            End If
            If Not AnfragenKorrigiert Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Error Offset/Count too long:" + gAuftrag.Anzahl.ToString, 10060 _
                                              , MyArray)
                ' Count 0 in entry 25 tells the host that nothing was transferred, while still
                ' giving it a completion instead of silence.
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, AuftragNR, MyArray)
                BinNochDran = False
                Exit Sub

            End If
        End If

        'Timer oder Counter ?
        Select Case Left(newAddress, 1)
            Case "T", "C"
                Dim NewReadneeded As Boolean = False
                'Prüfen ob TMR / CTR schon im Buffer ist!
                'Falls Ja schauen ob der Buffer gültig ist !
                If TCList.Contains(newAddress) Then
                    ' The Hashtable returns an Object, and assigning it to the structure gives a
                    ' separate copy of the cached value.
                    TCBuffer = TCList.Item(newAddress)
                    If GetSeconds() > TCBuffer.Timestamp + gAuftrag.VarZeit Or TCBuffer.Anzahl < gAuftrag.Anzahl Then
                        TCList.Remove(newAddress)

                        NewReadneeded = True
                    End If
                Else
                    'not exists - read new
                    NewReadneeded = True
                End If

                If NewReadneeded Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R Buffer for:" & newAddress, 0 _
                                                      , MyArray)
                    ' Each element comes back as three values, so Anzahl 4 asks for 12; the array
                    ' returned by ReadAny replaces the one sized here.
                    ReDim BufferStatus(gAuftrag.Anzahl * 3 - 1)

                    BufferStatus = DF1Comm1.ReadAny(newAddress, gAuftrag.Anzahl * 3)
                    ' A failed read drops the request with code 10081 and sends no completion.
                    If BufferStatus Is Nothing Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " + gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + " Error reading", 10081 _
                                                  , MyArray)
                        BinNochDran = False
                        Exit Sub
                    End If

                    ReDim TCBuffer.Stat(gAuftrag.Anzahl - 1)
                    ReDim TCBuffer.PRE(gAuftrag.Anzahl - 1)
                    ReDim TCBuffer.ACC(gAuftrag.Anzahl - 1)
                    ' Unpacks in groups of three in the order Stat, PRE, ACC: values 5, 100, 40,
                    ' 0, 200, 7 give element 0 = (5, 100, 40) and element 1 = (0, 200, 7). Each
                    ' value must parse as a 16-bit integer.
                    For i = 0 To BufferStatus.Length - 1 Step 3
                        TCBuffer.Stat(j) = System.Convert.ToInt16(BufferStatus(i))
                        TCBuffer.PRE(j) = System.Convert.ToInt16(BufferStatus(i + 1))
                        TCBuffer.ACC(j) = System.Convert.ToInt16(BufferStatus(i + 2))
                        j = j + 1

                    Next
                    TCBuffer.Anzahl = gAuftrag.Anzahl
                    TCBuffer.Offset = gAuftrag.Offset
                    TCBuffer.Timestamp = GetSeconds()
                    ' Add would fail on an existing key, but the entry was either absent or
                    ' removed above.
                    TCList.Add(newAddress, TCBuffer)

                End If


                'Read or Write
                Dim N As Integer
                Dim newAddress2 As String
                Dim k As Integer
                Dim SendBuffer(2) As Integer
                Dim BufferString As String
                ' A read copies one field per element into MyArray(30 + N); the range of
                ' Datenbereich picks PRE, ACC or Stat for both T and C.
                If gAuftrag.Auftragstyp = 2 Then
                    'Read von TCList und Übertragen zum VA
                    For N = 0 To gAuftrag.Anzahl - 1
                        Select Case gAuftrag.Datenbereich
                            Case 4097 To 5120 'PRE
                                MyArray(30 + N) = TCBuffer.PRE(N)
                            Case 5121 To 6144 'ACC
                                MyArray(30 + N) = TCBuffer.ACC(N)
                            Case 6145 To 7168 'STat
                                MyArray(30 + N) = TCBuffer.Stat(N)
                            Case 7169 To 8192 'PRE
                                MyArray(30 + N) = TCBuffer.PRE(N)
                            Case 8193 To 9216 'ACC
                                MyArray(30 + N) = TCBuffer.ACC(N)
                            Case 9217 To 10240 'STat
                                MyArray(30 + N) = TCBuffer.Stat(N)
                        End Select
                    Next N

                End If

                ' A write handles one element at a time. It reads the element's three current
                ' values, replaces only the field chosen by the range, and writes all three back,
                ' so the other two fields keep what the device holds.
                If gAuftrag.Auftragstyp = 3 Then
                    'Vom Va lesen und nach TCLIst übertragen
                    newAddress2 = newAddress
                    'Bausteinnr ??
                    k = InStr(newAddress2, ":")
                    ' Strips ":offset" so each element can be addressed on its own, e.g. "T5:2"
                    ' becomes "T5".
                    If k > 0 Then newAddress2 = Left(newAddress2, k - 1)
                    'N2:1

                    For N = 0 To gAuftrag.Anzahl - 1

                        ' E.g. Datenbereich 5125, Offset 2 and Anzahl 2 address "T5:2" and then
                        ' "T5:3", setting ACC from MyArray(30) and MyArray(31).
                        newAddress = newAddress2 & ":" & (gAuftrag.Offset + N).ToString

                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W Buffer for:" & newAddress, 0 _
                                                , MyArray)
                        ReDim BufferStatus(2)

                        BufferStatus = DF1Comm1.ReadAny(newAddress, 3)
                        If BufferStatus Is Nothing Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing", 10181 _
                                                      , MyArray)
                            BinNochDran = False
                            Exit Sub
                        End If
                        BufferString = ""
                        For i = 0 To BufferStatus.Length - 1
                            BufferString = BufferString & BufferStatus(i) & " ; "
                        Next
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "BufferData= " & BufferString, 0 _
                                                , MyArray)
                        ' SendBuffer holds exactly the three fields Stat, PRE and ACC, in the
                        ' order ReadAny returned them.
                        ReDim SendBuffer(2)

                        For k = 0 To BufferStatus.Length - 1
                            SendBuffer(k) = System.Convert.ToInt16(BufferStatus(k))
                        Next
                        Select Case gAuftrag.Datenbereich
                            Case 4097 To 5120 'PRE
                                SendBuffer(1) = MyArray(30 + N)
                            Case 5121 To 6144 'ACC
                                SendBuffer(2) = MyArray(30 + N)
                            Case 6145 To 7168 'STat
                                SendBuffer(0) = MyArray(30 + N)
                            Case 7169 To 8192 'PRE
                                SendBuffer(1) = MyArray(30 + N)
                            Case 8193 To 9216 'ACC
                                SendBuffer(2) = MyArray(30 + N)
                            Case 9217 To 10240 'STat
                                SendBuffer(0) = MyArray(30 + N)
                        End Select


                        BufferString = SendBuffer(0).ToString + " ; " + SendBuffer(1).ToString + " ; " + SendBuffer(2).ToString

                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W Buffer 3" & BufferString, 0 _
                                                     , MyArray)
                        ' A nonzero result counts as failure: the request ends with code 10181 and
                        ' no completion, and elements already written in earlier passes stay
                        ' written.
                        If DF1Comm1.WriteData(newAddress, 3, SendBuffer) <> 0 Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing", 10181 _
                                                      , MyArray)
                            BinNochDran = False
                            Exit Sub
                        End If

                    Next N

                End If


                'fertig melden
                MyArray(25) = gAuftrag.Anzahl
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, AuftragNR, MyArray)
                BinNochDran = False


            Case Else 'Alle anderen Baustingstypen
                If gAuftrag.Auftragstyp = 2 Then
                    Try
                        Dim StatusValue As Object()
                        ReDim StatusValue(gAuftrag.Anzahl - 1)

                        'Float ??
                        'Buchstabe, Division 2 mit Offset
                        Select Case gAuftrag.Datenbereich
                            ' Float areas take offset and count in host words, two per float, so
                            ' both are halved: Offset 10 and Anzahl 4 read 2 floats starting at
                            ' "F8:5".
                            Case 8, 3073 To 4096
                                Dim newAddress2 As String = newAddress
                                'Bausteinnr ??
                                Dim k As Integer = InStr(newAddress2, ":")
                                If k > 0 Then newAddress2 = Left(newAddress2, k - 1)

                                newAddress = newAddress2 & ":" & (gAuftrag.Offset / 2).ToString

                                StatusValue = DF1Comm1.ReadAny(newAddress, gAuftrag.Anzahl / 2)
                                'Umrechnung Bytes
                                If Not (StatusValue Is Nothing) Then
                                    Dim Uebergabeparameter As String = ""
                                    For i = 0 To StatusValue.Length - 1
                                        Uebergabeparameter = Uebergabeparameter + StatusValue(i) + ";"
                                    Next

                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, newAddress & " Float=" & Uebergabeparameter, 0 _
                                                          , MyArray)
                                    ' Each float is split into its four bytes, and two Int16
                                    ' values are built from them, low half first in machine byte
                                    ' order. On a little-endian machine, 1.0 gives MyArray(30) = 0
                                    ' and MyArray(31) = 16256.
                                    Dim SingleArray As Single
                                    Dim Bytes() As Byte
                                    Dim ByteCount As Integer = 0
                                    For i = 0 To StatusValue.Length - 1
                                        SingleArray = System.Convert.ToSingle(StatusValue(i))
                                        ReDim Bytes(3)
                                        Bytes = System.BitConverter.GetBytes(SingleArray)
                                        MyArray(30 + ByteCount) = System.BitConverter.ToInt16(Bytes, 0)
                                        ByteCount += 1
                                        MyArray(30 + ByteCount) = System.BitConverter.ToInt16(Bytes, 2)
                                        ByteCount += 1
                                    Next

                                End If
                            Case Else
                                'Warum bei Sinauml auch Array ???
                                StatusValue = DF1Comm1.ReadAny(newAddress, gAuftrag.Anzahl)
                                If Not (StatusValue Is Nothing) Then
                                    For i = 0 To StatusValue.Length - 1
                                        MyArray(30 + i) = System.Convert.ToInt16(StatusValue(i))
                                    Next
                                End If
                        End Select
                        'Erfolg ???
                        If Not (StatusValue Is Nothing) Then
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, AuftragNR, MyArray)
                            BinNochDran = False
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " + gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + " Error reading", 10081 _
                                                  , MyArray)
                            BinNochDran = False

                        End If
                    Catch ex As Exception
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " + gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + " Error reading:" + ex.ToString, 10080 _
                                                 , MyArray)
                        BinNochDran = False
                        Exit Sub
                    End Try
                End If
                If gAuftrag.Auftragstyp = 3 Then
                    Dim ReturnValue As Integer = -1
                    Try
                        If newAddress = "ST" Then
                            'Status nicht schreibbar
                        ElseIf newAddress.IndexOf("F") >= 0 Then
                            Dim newAddress2 = newAddress
                            'Bausteinnr ??
                            Dim k As Integer = InStr(newAddress2, ":")
                            If k > 0 Then newAddress2 = Left(newAddress2, k - 1)
                            Dim BufferSingle As Single
                            ' Rebuilds each float from two host words, the reverse of the read
                            ' split: i = 0 with Offset 10 writes MyArray(30) and MyArray(31) as
                            ' one Single to "F8:5". Each float is a separate write, and
                            ' ReturnValue keeps the result of the last one.
                            For i = 0 To gAuftrag.Anzahl - 1 Step 2

                                newAddress = newAddress2 & ":" & ((gAuftrag.Offset + i) / 2).ToString
                                Dim ba0 As Byte() = System.BitConverter.GetBytes(MyArray(30 + i))
                                Dim ba1 As Byte() = System.BitConverter.GetBytes(MyArray(31 + i))
                                Dim BA2() As Byte
                                ReDim BA2(3)
                                ba0.CopyTo(BA2, 0)
                                ba1.CopyTo(BA2, 2)

                                BufferSingle = System.BitConverter.ToSingle(BA2, 0)
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write (" & gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + ") -> " + newAddress + " : " + CStr(BufferSingle), -1 _
                                                         , MyArray)
                                ReturnValue = DF1Comm1.WriteData(newAddress, BufferSingle)


                            Next

                        ElseIf gAuftrag.Anzahl = 1 Then
                            ' A single value is written on its own, without building an array.
                            ReturnValue = DF1Comm1.WriteData(newAddress, MyArray(30))



                        Else
                            ' Several values are copied into an Integer array and sent in one
                            ' WriteData call that also passes the count.
                            Dim WriteArray() As Integer
                            ReDim WriteArray(gAuftrag.Anzahl - 1)

                            For i = 0 To gAuftrag.Anzahl - 1
                                WriteArray(i) = MyArray(30 + i)
                            Next
                            ReturnValue = DF1Comm1.WriteData(newAddress, gAuftrag.Anzahl, WriteArray)

                        End If


                        ' A result of 0 means success and triggers the completion. Any other value
                        ' ends with code 10181, and an exception ends with 10180; neither case
                        ' sends a completion.
                        If ReturnValue = 0 Then
                            'Erfolg:
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, AuftragNR, MyArray)
                            BinNochDran = False
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing", 10181 _
                                                      , MyArray)
                            BinNochDran = False
                            Exit Sub

                        End If
                    Catch ex As System.Exception
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing:" + ex.ToString, 10180 _
                                                  , MyArray)
                        BinNochDran = False
                        Exit Sub
                    End Try


                End If
        End Select
        If DebugMode Then

        End If
        BinNochDran = False
End Sub


#Region "Event"
    ''' <summary>
    ''' Only reports the error, with code 401. Reconnecting happens on the next request, which calls
    ''' connect whenever Connected is False.
    ''' </summary>
    Private Sub connectionError(ByVal sender As Object, ByVal e As EventArgs)
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connection error, try to reconnect", 401, MyArray)

    End Sub

    Private Sub communicationError(ByVal sender As Object, ByVal e As ErrorMessageEventArgs)
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, e.message, e.errorCode, MyArray)
    End Sub

#End Region ' Event
    'Timestamp für Timer und Counter

    Private Function GetSeconds() As Long
        Dim Yearnow As Long
        Dim daynow As Long
        Dim monthnow As Long
        Dim hournow As Long
        Dim minutesnow As Long
        Dim secondsnow As Long
        Dim totalseconds As Long
        Dim timestr As String

        Try

            Yearnow = DateTime.Now.Year()
            daynow = DateTime.Now.Day()
            monthnow = DateTime.Now.Month()
            hournow = DateTime.Now.Hour()
            minutesnow = DateTime.Now.Minute()
            secondsnow = DateTime.Now.Second()
            totalseconds = 0
            If (Yearnow > 2000) Then
                Yearnow = Yearnow - 2000
            End If
            totalseconds = Yearnow * (366 * 31 * 86400)
            totalseconds = totalseconds + (monthnow * 31 * 86400)
            totalseconds = totalseconds + daynow * 86400
            totalseconds = totalseconds + hournow * 3600
            totalseconds = totalseconds + minutesnow * 60
            totalseconds = totalseconds + secondsnow
            GetSeconds = totalseconds

        Catch error1 As System.Exception

            timestr = error1.ToString()

        End Try
    End Function 'GetSeconds 

End Class
