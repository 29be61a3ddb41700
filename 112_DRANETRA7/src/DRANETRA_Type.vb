' Moves blocks of 16-bit words between the host's order arrays and PLC memory reached through
' PLC32.DLL. The host sets HostCallBack, calls DRANETRA_INIT once with a channel number and init
' array, calls DRANETRA_Auftrag for each order, and calls DRANETRA_Beenden at the end. Each
' order's header is copied into MyArray, and its data area and offset select a ReadVals or
' WriteVals call on a 2001-byte buffer. Words are byte-swapped between the host's Short values and
' the PLC's high-byte-first layout. Results go back through the callback: DRANETRA_AuftragFertig
' on success, or DRANETRA_Fehler with 10080 for a read and 10180 for a write on failure.
Imports Schnittstellen

Public Class DRANETRA_Type

    Implements iDRANETRA_Type

    ''' <summary>
    ''' Host callback that receives every result and debug text, so it must be set before
    ''' DRANETRA_Auftrag runs.
    ''' </summary>
    Private m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' 301 slots handed to every callback: indices 0 to 29 hold the order header and index 30
    ''' onward holds the data words, so at most 271 words fit.
    ''' </summary>
    Private MyArray(300) As Short
    ''' <summary>
    ''' Number of the order being processed, echoed back in DRANETRA_AuftragFertig.
    ''' </summary>
    Private m_AuftragNR As Short
    Private Const Version As String = "V1.0.3 IBH SoftSPS"
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every callback.
    ''' </summary>
    Private m_KanalNR As Short
    ''' <summary>
    ''' Result of DLLtyp. The value 5 switches block-number areas to the alternative type code in
    ''' both read and write.
    ''' </summary>
    Private m_S_Typ As Integer
    ''' <summary>
    ''' Set from iVKKInit(7) and read only by getOffset.
    ''' </summary>
    Private S7 As Boolean
    Private z1 As Integer
    ''' <summary>
    ''' Compared with "" before an order is processed. VB string comparison treats Nothing as equal
    ''' to "", so an unassigned field also lets the order through.
    ''' </summary>
    Private Ergebnis As String


    ''' <summary>
    ''' External entry points of PLC32.DLL, bound on first call. The Vals parameters are ByRef Byte,
    ''' so passing SendeDatenSPS(0) lets the DLL read or fill the buffer starting at that element
    ''' for size bytes.
    ''' </summary>
    Public Declare Function ReadVal Lib "PLC32.DLL" (ByVal Typ As Integer, ByVal nr As Integer, ByVal DBNr As Integer, ByVal size As Integer, ByRef val As Integer) As Integer
    Public Declare Function WriteVal Lib "PLC32.DLL" (ByVal Typ As Integer, ByVal nr As Integer, ByVal DBNr As Integer, ByVal size As Integer, ByVal val As Integer) As Integer
    Public Declare Function ReadVals Lib "PLC32.DLL" (ByVal Typ As Integer, ByVal nr As Integer, ByVal DBNr As Integer, ByVal size As Integer, ByRef Vals As Byte) As Integer
    Public Declare Function WRVAL Lib "PLC32.DLL" Alias "wrVal" (ByVal vtyp As String, ByVal nr As Long, ByVal DBNr As Long, ByVal size As Integer, ByVal val As Long, ByRef ok As Integer) As Integer
    Public Declare Function RDVAL Lib "PLC32.DLL" Alias "rdVal" (ByVal vtyp As String, ByVal nr As Long, ByVal DBNr As Long, ByVal size As Integer, ByRef ok As Integer) As Long
    Public Declare Function WriteVals Lib "PLC32.DLL" (ByVal Typ As Integer, ByVal nr As Integer, ByVal DBNr As Integer, ByVal size As Integer, ByRef Vals As Byte) As Integer
    Public Declare Function ReadDB Lib "PLC32.DLL" (ByVal nr As Integer, ByRef Baustein As Short, ByRef Anzahl As Integer, ByVal Synchron As Integer) As Integer
    Public Declare Function WriteDB Lib "PLC32.DLL" (ByVal nr As Integer, ByRef Baustein As Short, ByRef Anzahl As Integer, ByVal Synchron As Integer) As Integer
    Public Declare Function ReadDB_S7 Lib "PLC32.DLL" (ByVal nr As Integer, ByRef Baustein As Byte, ByRef Anzahl As Integer) As Integer
    Public Declare Function WriteDB_S7 Lib "PLC32.DLL" (ByVal nr As Integer, ByRef Baustein As Byte, ByRef Anzahl As Integer) As Integer
    Public Declare Function ChangeShortLOHI Lib "PLC32.DLL" (ByVal val As Short) As Short
    Public Declare Function ChangeLongLOHI Lib "PLC32.DLL" (ByVal val As Integer) As Integer
    Public Declare Function IEEEtoMC5 Lib "PLC32.DLL" (ByVal FloatVal As Single) As Integer
    Public Declare Function MC5toIEEE Lib "PLC32.DLL" (ByVal MC5Val As Integer) As Single
    Public Declare Function FloatToMC5 Lib "PLC32.DLL" (ByVal FloatVal As Single, ByRef MC5Val As Integer) As Short
    Public Declare Function MC5ToFloat Lib "PLC32.DLL" (ByVal MC5Val As Integer, ByRef FloatVal As Single) As Short
    Public Declare Function DLLtyp Lib "PLC32.DLL" () As Integer

    ''' <summary>
    ''' Gives gAuftrag.Daten 256 elements, indices 0 to 255.
    ''' </summary>
    Public Sub New()
        ReDim gAuftrag.Daten(255)
    End Sub

    ''' <summary>
    ''' Appends each byte's decimal digits until the first zero byte, so bytes 65, 66, 0 yield
    ''' "6566". The array must contain a zero byte, or indexing runs past its end.
    ''' </summary>
    Public Function BytesToString(ByRef Str1() As Byte) As String
        Dim i As Integer = 0
        Dim Ergebnis As String = ""
        While Str1(i) <> 0
            Ergebnis = Ergebnis & Str1(i).ToString
            i = i + 1
        End While
        Return Ergebnis

    End Function

    ''' <summary>
    ''' Stored reference used by DRANETRA_INIT and DRANETRA_Auftrag for all reports.
    ''' </summary>
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
    Private gsServerName, gsTopicName, gsGlobalName As String

    ''' <summary>
    ''' Parameters of the current order, filled from iVKKDat at the start of each DRANETRA_Auftrag.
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
        Dim Daten() As Short
    End Structure

    'Hier stehen später die aktuellen Aufträge drin
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short
    Private GlbAnzahl As Short
    ''' <summary>
    ''' Enabled by bit 0 of iVKKInit(19), overwritten per order from iVKKDat(29), and cleared by
    ''' DRANETRA_Beenden. When set, it adds text reports through DRANETRA_Fehler with code 0.
    ''' </summary>
    Private DebugMode As Boolean

    Private IsRunning As Boolean

    ''' <summary>
    ''' Busy flag that makes a nested or concurrent DRANETRA_Auftrag return without doing anything
    ''' or sending any report.
    ''' </summary>
    Private BinNochDran As Boolean

    ' Einmalige Initialisierung bei Programmstart. Hier sollen Kanäle geöffnet werden.
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT

        Try
            m_KanalNR = KanalNR

            ' Only switches debug mode on. A zero bit leaves any earlier setting in place.
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If


            iVKKInit(9) = 0                 'Testweise!!!


            IsRunning = False
            BinNochDran = False

            ' Any nonzero value counts as S7.
            If iVKKInit(7) Then
                S7 = True
            Else
                S7 = False
            End If

            ' This message runs before DLLtyp, so it shows the previous m_S_Typ, which is 0 on the
            ' first call.
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver for SoftSPS - " & m_S_Typ.ToString & " S7=" & S7.ToString, 0, MyArray)
            End If
            Try
                ' If the DLL call throws, m_S_Typ keeps its previous value.
                m_S_Typ = DLLtyp()
            Catch ex As Exception

            End Try


            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver for SoftSPS - " & m_S_Typ.ToString, 0, MyArray)
            End If

        Catch ex As Exception
            ' The exception text stays in a local variable, so a failed initialisation is not
            ' reported to the host.
            Dim fehlerText As String = ex.ToString
            fehlerText = fehlerText
        End Try
    End Sub


    ' wird jedesmal beim Start des Auftrages ausgeführt.
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        Dim i As Short
        Dim ErrorNumber As Integer
        Dim ErrorInfo As Integer
        Dim val As Integer
        Dim SendeDatenSPS() As Byte
        Dim b1, b2 As Byte


        Try
            ' An order arriving while one is still running is dropped silently.
            If BinNochDran Then Exit Sub

            BinNochDran = True

            ' 2001 bytes hold up to 1000 words, which is more than the 271 that MyArray can take.
            ReDim SendeDatenSPS(2000)

            'Erst mal prüfen ob Modul frei ist
            If Ergebnis = "" Then
                'Frei-->dann merken und Auftrag verarbeiten
                m_AuftragNR = AuftragNR

                'Struktur vorbereiten
                gAuftrag.Station = iVKKDat(22)
                ' Header layout of iVKKDat: 1 = order type, 13/14 = GR/PV, 15 = variable type, 23
                ' = data area, 24 = offset, 25 = word count.
                gAuftrag.GR = iVKKDat(13)
                gAuftrag.PV = iVKKDat(14)
                gAuftrag.VarTyp = iVKKDat(15)           'Für Lesen
                gAuftrag.Datenbereich = iVKKDat(23)
                gAuftrag.Offset = iVKKDat(24)
                gAuftrag.Anzahl = iVKKDat(25)

                gAuftrag.ServerName = Trim(sServerName)
                gAuftrag.TopicName = sTopicName
                gAuftrag.GlobalName = sGlobalName
                gAuftrag.Auftragstyp = iVKKDat(1)
                ' Any nonzero value turns debug mode on for this order and the ones after it.
                If (iVKKDat(29)) Then
                    DebugMode = True
                Else
                    DebugMode = False
                End If


                'Jetzt verarbeiten
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        'Lesen
                        For i = 0 To 29
                            ' Needs iVKKDat to have at least 30 elements; otherwise the exception
                            ' path reports 10080.
                            MyArray(i) = iVKKDat(i)
                        Next
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl
                        'Lesen des oder der Werte
                        ErrorNumber = 0
                        ' Both limits must hold. For example, Anzahl = 271 gives 542 bytes ≤ 2001
                        ' and 301 ≤ 301, so it passes; 272 fails. ErrorNumber then stays 0 and the
                        ' order is reported as failed.
                        If AnzahlPasstInPuffer(gAuftrag.Anzahl, SendeDatenSPS) AndAlso 30 + CInt(gAuftrag.Anzahl) <= MyArray.Length Then
                        Select Case gAuftrag.Datenbereich
                            ' The three fixed area numbers use block number 0. The DLL size
                            ' argument is in bytes, twice the word count.
                            Case 30000
                                ErrorNumber = ReadVals(77, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                            Case 30001
                                ErrorNumber = ReadVals(69, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                            Case 30002
                                ErrorNumber = ReadVals(65, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))

                            ' Any other area value is passed on as the block number.
                            Case Else
                                ErrorInfo = 132
                                ErrorNumber = &HFFFF
                                If (m_S_Typ = 5) Then
                                    'S7 Umschaltung
                                    ErrorNumber = ReadVals(68, gAuftrag.Offset, gAuftrag.Datenbereich, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                                Else
                                    ErrorNumber = ReadVals(66, gAuftrag.Offset, gAuftrag.Datenbereich, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                                End If

                        End Select
                        End If

                        If (DebugMode) Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "RD (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") DB=" & gAuftrag.Datenbereich.ToString & " Off=" & gAuftrag.Offset.ToString & " anz=" & gAuftrag.Anzahl.ToString & " = " & ErrorNumber.ToString, 0, MyArray)
                        End If
                        ' Only a positive DLL result counts as success. With Anzahl = 0 the copy
                        ' loop runs no times.
                        If (ErrorNumber > 0) Then                'Read OK.

                            For i = 0 To gAuftrag.Anzahl - 1

                                ' PLC words arrive high byte first, while B2I takes the low byte
                                ' first, so the pair is passed swapped: bytes &H12, &H34 become
                                ' &H1234. Results start at MyArray(30). With 301 slots, at most
                                ' 271 words fit, so larger counts are rejected before the read.
                                MyArray(30 + i) = B2I(SendeDatenSPS(i * 2 + 1), SendeDatenSPS(i * 2))

                            Next
                            ' Reports the header plus the read words from index 30 onward.
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", 10080, MyArray)
                        End If
                    Case 3
                        'Schreiben
                        'Feldeinträge übertragen
                        For i = 0 To UBound(iVKKDat)
                            ' Copies the whole host array, so words to be written must sit at
                            ' iVKKDat(30) onward. An array longer than 301 elements throws, and
                            ' the order ends with 10180.
                            MyArray(i) = iVKKDat(i)
                        Next
                        ErrorNumber = 0
                        If AnzahlPasstInPuffer(gAuftrag.Anzahl, SendeDatenSPS) AndAlso 30 + CInt(gAuftrag.Anzahl) <= MyArray.Length Then
                        For i = 0 To gAuftrag.Anzahl - 1
                            ' I2B returns the low byte in b1 and the high byte in b2 on a
                            ' little-endian machine. Storing b2 first sends &H1234 as bytes &H12,
                            ' &H34.
                            val = MyArray(30 + i)
                            I2B(val, b1, b2)
                            SendeDatenSPS(i * 2) = b2
                            SendeDatenSPS(i * 2 + 1) = b1

                        Next
                        ' The area mapping mirrors the read branch.
                        Select Case gAuftrag.Datenbereich
                            Case 30000
                                ErrorNumber = WriteVals(77, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                            Case 30001
                                ErrorNumber = WriteVals(69, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                            Case 30002
                                ErrorNumber = WriteVals(65, gAuftrag.Offset, 0, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                            Case Else
                                ErrorInfo = 132
                                ErrorNumber = &HFFFF
                                If (m_S_Typ = 5) Then
                                    'S7 Umschaltung
                                    ErrorNumber = WriteVals(68, gAuftrag.Offset, gAuftrag.Datenbereich, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                                Else
                                    ErrorNumber = WriteVals(66, gAuftrag.Offset, gAuftrag.Datenbereich, gAuftrag.Anzahl * 2, SendeDatenSPS(0))
                                End If

                        End Select
                        End If
                        If (DebugMode) Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "WR (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") DB=" & gAuftrag.Datenbereich.ToString & " Off=" & gAuftrag.Offset.ToString & " anz=" & gAuftrag.Anzahl.ToString & " = " & ErrorNumber.ToString, 0, MyArray)
                        End If
                        ' Restores header fields after the debug report, so the callback sees the
                        ' order's GR, PV and count.
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl
                        If (ErrorNumber > 0) Then
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", 10180, MyArray)
                        End If

                End Select
                'Auftrag ausgeführt

            End If

            ' Also reached when Ergebnis was not empty. Order types other than 2 and 3 fall
            ' through here with no report at all.
            BinNochDran = False
        Catch ex As Exception
            BinNochDran = False
            ' In debug mode the exception text is reported as well. Read and write orders then
            ' get their usual error code.
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR VDF " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " " & ex.ToString, 0, MyArray)
            End If
            ' Only read and write orders get an error code. The order type is whatever gAuftrag
            ' held when the exception occurred.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", 10080, MyArray)
                Case 3
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", 10180, MyArray)
            End Select
        End Try
    End Sub


    ' Wird jedesmal am Programmende ausgeführt um alle Kanäle wieder zu schließen.
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        ' The only effect is clearing debug mode; iVKKInit is not used.
        Try
            DebugMode = False



        Catch ex As Exception

        End Try

    End Sub


    Private Function AnzahlPasstInPuffer(ByVal Anzahl As Short, ByVal Puffer() As Byte) As Boolean
        ' CInt keeps the product in Integer range. With the 2001-byte buffer, Anzahl = 1000 passes
        ' (2000 bytes) and 1001 fails (2002 bytes). Negative counts are rejected.
        Return Anzahl >= 0 AndAlso CInt(Anzahl) * 2 <= Puffer.Length
    End Function

    Public Function getOffset(ByVal Offset As Integer) As Integer
        'Liefert den Offset je nach SPS-Typ neu zurück. Bei S7 werden Halbworte
        Dim offset1 As Integer
        ' For S7, the offset is halved by integer division, so 7 becomes 3. Zero stays 0 either
        ' way.
        If (S7 = True) Then
            If (Offset = 0) Then
                offset1 = 0
            Else
                offset1 = Offset \ 2
            End If
        Else
            offset1 = Offset
        End If
        Return offset1

    End Function

    ''' <summary>
    ''' BitConverter uses machine byte order, so on a little-endian machine Byte1 is the low byte:
    ''' B2I(&amp;H34, &amp;H12) = &amp;H1234. The result is signed, so &amp;HFF, &amp;HFF gives -1.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim Bytes(2) As Byte
        Dim Wert As Short

        Bytes(0) = Byte1
        Bytes(1) = Byte2
        Wert = BitConverter.ToInt16(Bytes, 0)
        Return Wert
    End Function


    ''' <summary>
    ''' Byte1 is the least significant byte on a little-endian machine, so bytes 1, 0, 0, 0 give 1.
    ''' </summary>
    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        Dim Bytes(3) As Byte
        Dim Wert As Integer

        Bytes(0) = Byte1
        Bytes(1) = Byte2
        Bytes(2) = Byte3
        Bytes(3) = Byte4
        Wert = BitConverter.ToInt32(Bytes, 0)
        Return Wert
    End Function

    ''' <summary>
    ''' Reads the four bytes as an IEEE single in machine byte order.
    ''' </summary>
    Public Function B2F(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Single
        Dim Bytes(3) As Byte
        Dim Wert As Single

        Bytes(0) = Byte1
        Bytes(1) = Byte2
        Bytes(2) = Byte3
        Bytes(3) = Byte4
        Wert = BitConverter.ToSingle(Bytes, 0)
        Return Wert
    End Function

    ''' <summary>
    ''' Reads eight bytes as an IEEE double and then rounds it to Single precision.
    ''' </summary>
    Public Function B2D(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte, ByVal Byte5 As Byte, ByVal Byte6 As Byte, ByVal Byte7 As Byte, ByVal Byte8 As Byte) As Single
        Dim Bytes(7) As Byte
        Dim Wert As Single

        Bytes(0) = Byte1
        Bytes(1) = Byte2
        Bytes(2) = Byte3
        Bytes(3) = Byte4
        Bytes(4) = Byte5
        Bytes(5) = Byte6
        Bytes(6) = Byte7
        Bytes(7) = Byte8


        Wert = CSng(BitConverter.ToDouble(Bytes, 0))
        Return Wert
    End Function

    ''' <summary>
    ''' GetBytes returns a new 2-byte array that replaces the local one. bWert1 gets the low byte
    ''' and bWert2 the high byte on a little-endian machine: &amp;H1234 gives &amp;H34 and &amp;H12.
    ''' iWert is not changed.
    ''' </summary>
    Public Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim Bytes(2) As Byte

        Bytes = BitConverter.GetBytes(iWert)
        bWert1 = Bytes(0)
        bWert2 = Bytes(1)
    End Sub

    ''' <summary>
    ''' Shows bytes iStart to iStop inclusive as hex without leading zeros, each followed by ";", in
    ''' a modal box titled Meldung. If iStart &gt; iStop, the text is empty.
    ''' </summary>
    Public Sub ShowHexString(ByVal Meldung As String, ByRef Datas() As Byte, ByVal iStart As Short, ByVal iStop As Short)
        Dim i As Integer
        Dim mytext As String

        For i = iStart To iStop
            mytext = mytext & Hex(Datas(i)) & ";"
        Next
        MsgBox(mytext, MsgBoxStyle.Critical, Meldung)
    End Sub


    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Processes pending window messages on the calling thread before returning.
    ''' </summary>
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub


End Class
