' #################################################################################
' * Dateiname:                                 VKMTYPE.VB
' *
' * Classname:                                 DRANETRA_Type
' *
' ################################################################################# 

Imports System
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Net.Sockets
Imports Schnittstellen

Imports DRANETRA_79w.Tiny.UDP


''' <summary>
''' Runs a UDP link for a host that submits numbered jobs as Int16 word arrays and gets results back
''' through the iDRANETRA_Status callback. DRANETRA_INIT sets defaults for every station slot.
''' DRANETRA_Auftrag copies a job into gAuftrag and MyArray and passes it to GoForGold, which
''' allocates the station's receive buffer, resolves address and ports, starts one TinyClient
''' listener and then dispatches on job type (2 read, 3 write) and on GlobalName. Datagrams arrive
''' in client_AfterReceive, which appends them to the station buffer, and DatenAuswerten reports
''' them back as completed read jobs. HostCallBack has to be set before jobs are submitted, since
''' every result goes through it.
''' </summary>
Public Class DRANETRA_Type
   Implements iDRANETRA_Type

   ''' <summary>
   ''' Callback target for every completion, error and event report; GoForGold calls it on each job,
   ''' so it must not be Nothing by then.
   ''' </summary>
   Private m_DRANETRA_Status As iDRANETRA_Status
   ''' <summary>
   ''' Shared reply buffer with indices 0 to 300. Job words are copied in, words 13, 14 and 25 carry
   ''' group, variable and count, and data values start at word 30. Job calls and the receive path
   ''' both write it.
   ''' </summary>
   Dim MyArray(300) As Int16

   ''' <summary>
   ''' Echoed in every AuftragFertig, including the ones DatenAuswerten sends for received data, so
   ''' those carry the number of the last job.
   ''' </summary>
   Private m_AuftragNR As Int16
   Const Version As String = "UDP Universal" & " V1.0.2.7"
   Private m_KanalNR As Int16

   ''' <summary>
   ''' True once the TinyClient is started; GoForGold creates a client only while it is False, and
   ''' both close paths reset it so the next job opens a new listener.
   ''' </summary>
   Dim m_FlagListener As Boolean
   Dim EVENT_THREAD As Thread
   Dim EVENT_THREAD_beenden As Boolean = False

   ''' <summary>
   ''' WithEvents wires client_AfterReceive to AfterReceive; setting the field to Nothing detaches
   ''' that handler.
   ''' </summary>
   Private WithEvents client As Tiny.UDP.TinyClient

   ''' <summary>
   ''' One slot per station number 0 to 255, indexed by gAuftrag.Station. Status 0 means no receive
   ''' buffer yet, 1 means the buffer is allocated and the slot is in use.
   ''' </summary>
   Private SK(255) As Socket_struct


   ''' <summary>
   ''' Status word reported to the host. Bit 0 is set after each send and each pushed receive, and a
   ''' write job to "status" replaces it with job word 30.
   ''' </summary>
   Private m_Status As Int16
   Private gsServerName As String
   Private gsTopicName As String
   Private gsGlobalName As String
   ''' <summary>
   ''' Latches to True once a job with Datenbereich 256 has run and is never cleared here.
   ''' </summary>
   Private ModusEvent As Boolean

   ''' <summary>
   ''' Current job, overwritten by each DRANETRA_Auftrag; the receive path also uses its Station to
   ''' pick the buffer slot.
   ''' </summary>
   Private gAuftrag As Auftrag_Structure

   Private DebugMode As Boolean
   ''' <summary>
   ''' Init word 4 plus one, for example 2 gives 3.
   ''' </summary>
   Private Fehlertoleranz As Int16
   ''' <summary>
   ''' Guards GoForGold against overlapping entry; BinNochDran does the same for DRANETRA_Auftrag.
   ''' </summary>
   Private IsRunning As Boolean

   Private BinNochDran As Boolean

   ' #####################################################################################################

   Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
      Get
         Return m_DRANETRA_Status
      End Get
      Set(ByVal Value As iDRANETRA_Status)
         m_DRANETRA_Status = Value
      End Set
   End Property

   ' #####################################################################################################

   Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
      Get
         Return Version
      End Get
   End Property


   ' #####################################################################################################
   ' ####### VARIABLEN DEKLARIEREN
   Structure Auftrag_Structure
      ''' <summary>
      ''' Filled from job words: GR 13, PV 14, VarTyp 15, Station 22, Datenbereich 23, Offset 24,
      ''' Anzahl 25, AuffrischModus 26, Intervall 27 and Auftragstyp 1.
      ''' </summary>
      Dim GR As Int16                        ' aktuelle Variablengruppe
      Dim PV As Int16                        ' aktuelle Prozessvariable
      Dim Offset As Int16
      Dim Anzahl As Int16
      Dim VarTyp As Int16
      Dim AuffrischModus As Int16
      Dim Intervall As Int16
      Dim Datenbereich As Int16
      Dim Station As Int16
      Dim VarZeit As Int16
      Dim ServerName As String
      Dim TopicName As String
      Dim GlobalName As String
      Dim Auftragstyp As Int16
   End Structure

   Structure EventItem
      ''' <summary>
      ''' Registration of a host variable that is pushed when data arrives. Aktiv becomes 1 when a
      ''' read job uses AuffrischModus 2, and Wert holds the status value last pushed, so an
      ''' unchanged status is not sent again.
      ''' </summary>
      Dim Aktiv As Int16           ' Event aktiv
      Dim GR As Int16              ' Variablengruppe
      Dim PV As Int16              ' Prozessvariable
      Dim Anzahl As Int16          ' Anzahl zu übertragender Variablen
      Dim Time1 As Single
      Dim Buffer As String
      Dim Wert As Integer
   End Structure

   Structure Socket_struct
      ''' <summary>
      ''' Per-station state. UDPBuffer holds 4097 bytes, and UDPBufferLength counts the bytes
      ''' received since the last clear. A Sendlength above 0 fixes the datagram length of later
      ''' sends.
      ''' </summary>
      Dim Status As Int16
      Dim Adresse As String

      ''' <summary>
      ''' INIT sets these to 10511 and 2000; a job overwrites them only when its TopicName gives
      ''' ports.
      ''' </summary>
      Dim PortReceive As Integer
      Dim PortWrite As Integer

      Dim EventReceive As EventItem
      Dim EventStatus As EventItem
      Dim EventReceiveLength As EventItem

      Dim Sendlength As Int32
      Dim UDPBufferZeiger As Int32
      Dim UDPBufferLength As Int32

      Dim UDPBuffer() As Byte

      Dim ClientAvailable As Boolean
   End Structure

   ' #####################################################################################################

   Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_INIT

      Try
         ' Passed back on every callback so the host can tell channels apart.
         m_KanalNR = KanalNR

         ' Bit 0 of init word 19 turns on debug messages, sent through DRANETRA_Fehler with code 0.
         If (iVKKInit(19) And 1) <> 0 Then               ' 1 Bit testen !
            DebugMode = True
         End If

         ' Word 9 is cleared; the array is ByRef, so the host sees the 0.
         iVKKInit(9) = 0
         IsRunning = False
         BinNochDran = False


         If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize UDP", 0, MyArray)
         End If

         Fehlertoleranz = iVKKInit(4) + 1

         '---- Vorinitialisierung:
         iVKKInit(9) = 0

         ' Every slot gets an empty address and the default ports. Receive buffers are not created
         ' here; GoForGold allocates one on the first job for each station.
         For i As Integer = 0 To 255
            SK(i).Adresse = ""
            SK(i).PortWrite = 2000
            SK(i).PortReceive = 10511
         Next

         If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init UDP ok", 0, MyArray)
         End If

      Catch ex As Exception
         m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " & ex.ToString, 0, MyArray)
      End Try

   End Sub

   ' #####################################################################################################

   Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
      Dim i, j As Int16

      ' Re-entry guard. A job arriving while another runs is dropped without any
      ' DRANETRA_AuftragFertig.
      If BinNochDran Then Exit Sub
      ' Set before the Try and cleared at the end, on the close path or after an exception, so a
      ' throwing job does not block later ones.
      BinNochDran = True

      Try
   
         ' Re-read on every job, so word 29 overrides the debug setting from DRANETRA_INIT.
         If (iVKKDat(29) And 1) <> 0 Then                ' 1 Bit testen
            DebugMode = True
         Else
            DebugMode = False
         End If

         m_AuftragNR = AuftragNR
         ' Job words map to gAuftrag fields. For example, word 22 = 3 makes every later step use
         ' SK(3).
         gAuftrag.GR = iVKKDat(13)
         gAuftrag.PV = iVKKDat(14)
         gAuftrag.VarTyp = iVKKDat(15)
         gAuftrag.Station = iVKKDat(22)
         gAuftrag.Datenbereich = iVKKDat(23)
         gAuftrag.Offset = iVKKDat(24)
         gAuftrag.Anzahl = iVKKDat(25)
         gAuftrag.AuffrischModus = iVKKDat(26)
         gAuftrag.Intervall = iVKKDat(27)

         ' Only ServerName is trimmed here; TopicName is trimmed while GoForGold parses it.
         gAuftrag.ServerName = Trim(sServerName)
         gAuftrag.TopicName = sTopicName
         gAuftrag.GlobalName = sGlobalName
         gAuftrag.Auftragstyp = iVKKDat(1)

         ' ------- Kopiere Auftrag nach MyArray für Rückmeldungen ----
         For i = 0 To UBound(iVKKDat)
            MyArray(i) = iVKKDat(i)
         Next


         ' ======================================================================================
         ' ==== Port schließen
         If gAuftrag.Auftragstyp = 3 Then                ' Schreiben
            ' A write to "status" with bit value 16 set in word 30 closes the listener and never
            ' reaches GoForGold. Without that bit it falls through, and GoForGold stores word 30
            ' as the status.
            Select Case gAuftrag.GlobalName.ToLower
               Case Is = "status"
                  If (iVKKDat(30) And 16) <> 0 Then      ' 1 Bit testen
                     m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "closing socket..", 0, MyArray)
                     Try
                        SK(gAuftrag.Station).Status = 0
                        m_FlagListener = False
                        EVENT_THREAD_beenden = True

                        ' Stop errors, including a client that was never started, are swallowed so
                        ' the slot and flags are still reset.
                        client.Stop()
                        Sleep(100)
                        client = Nothing

                     Catch ex As Exception

                     End Try

                     Try

                        SK(gAuftrag.Station).Status = 0

                        ' The close is acknowledged with word 30 = 0 before returning; the lines
                        ' after this Try run only when that report throws.
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(30) = 0

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        BinNochDran = False
                        Exit Sub

                     Catch ex As Exception

                     End Try

                     IsRunning = False
                     BinNochDran = False
                     m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "reset socket done !", 0, MyArray)

                     Exit Sub

                  End If

            End Select
         End If


         ' All other jobs go here; GoForGold has its own IsRunning guard and sends its own
         ' completion reports.
         GoForGold()

      Catch ex As Exception
         ' Job exceptions are reported only in debug mode; otherwise the host gets neither an
         ' error nor a completion.
         If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error auftrag:" & ex.ToString, 0, MyArray)
         End If

      End Try

      BinNochDran = False

   End Sub

   ' #####################################################################################################

   Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_Beenden

      Try

         ' Stops the listener; any failure, such as a client that was never created, is ignored.
         m_FlagListener = False
         EVENT_THREAD_beenden = True

         client.Stop()
         Sleep(100)
         client = Nothing

      Catch ex As Exception

      End Try

   End Sub

   ' #####################################################################################################

   Public Sub GoForGold()
      Dim Port As String = ""
      Dim Fehlerklasse As Int16
      Dim Server As String
      Dim ServerAdresse As String

      Dim ip As Int16
      Dim ip1 As String
      Dim ip2 As String
      Dim k, j As Int16

      Dim PortReceive, PortWrite As Integer

      Dim i As Integer
      Dim ByteLow, ByteHigh As Byte

      Dim Buffer(4096) As Byte
      Dim bsize As Integer

      Dim Line, s1 As String
      Dim Byte1, Byte2 As Byte
      Dim b() As Byte
      Dim j1, j2 As Integer

     
      Static zz As Integer

      zz = zz + 1
      If zz > 32000 Then zz = 0

      ' A second entry returns at once and sends no completion report for that job.
      If IsRunning Then Exit Sub
      IsRunning = True


      Try

         ' ==========================================================
         ' #### Erzeuge Socket ####

         If SK(gAuftrag.Station).Status = 0 Then
            Try

               ' The first job for a station allocates New Byte(4096), which holds 4097 bytes.
               ' After a close job has set Status back to 0, the next job allocates a fresh buffer
               ' and earlier received data is discarded.
               SK(gAuftrag.Station).Status = 1
               SK(gAuftrag.Station).UDPBuffer = New Byte(4096) {}             ' 4 KB

            Catch ex As Exception

               m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error create socket..", 0, MyArray)
               IsRunning = False

               Exit Sub
            End Try
         End If

         ' ==========================================================
         ' #### Resolve Server Address ########

         Fehlerklasse = 2

         If SK(gAuftrag.Station).Status = 1 Then

            ' Fehlerklasse marks the current phase and is reported as 10000 plus its value, so a
            ' bad port string gives 10004.
            Fehlerklasse = 3                                     ' Kein Port resolved

            If gAuftrag.Station = 0 Then     ' 1. Modul
               Port = gAuftrag.ServerName
               SK(gAuftrag.Station).Adresse = Port
            Else

               ip = InStr(1, gAuftrag.ServerName, ".")
               If ip > 0 Then
                  ip = InStr(ip + 1, gAuftrag.ServerName, ".")

                  If ip > 0 Then
                     ip = InStr(ip + 1, gAuftrag.ServerName, ".")

                     If ip > 0 Then
                        ip1 = Left(gAuftrag.ServerName, ip)
                        ip2 = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - ip)
                        ' Implicit string-to-Int16 conversion; a non-numeric last part throws and
                        ' is reported with class 3.
                        k = ip2
                        j = k + gAuftrag.Station
                        Port = ip1 & j
                     End If
                  End If
               End If
               SK(gAuftrag.Station).Adresse = Port

            End If

            ' ==========================================================
            ' #### Resolve Ports

            Fehlerklasse = 4

            ' An empty or zero topic selects the default ports and leaves the slot's stored ports
            ' as they are. "2001/10512" gives PortWrite 2001 and PortReceive 10512, and a single
            ' "5000" is used for both.
            If (Trim(gAuftrag.TopicName) = "" Or Val(Trim(gAuftrag.TopicName)) = 0) Then
               PortReceive = 10511
               PortWrite = 2000
            Else
               ip = InStr(1, gAuftrag.TopicName, "/")
               If (ip > 0) Then
                  PortReceive = CInt(Right(gAuftrag.TopicName, gAuftrag.TopicName.Length - ip).Trim())
                  PortWrite = CInt(Left(gAuftrag.TopicName, ip - 1).Trim())
               Else
                  PortReceive = CInt(gAuftrag.TopicName)
                  PortWrite = CInt(gAuftrag.TopicName)
               End If
               SK(gAuftrag.Station).PortReceive = PortReceive
               SK(gAuftrag.Station).PortWrite = PortWrite

            End If

            ' One client serves every station. Its receive port comes from the station of the job
            ' that first starts it, and later jobs with other ports reuse it until a close.
            If (Not (m_FlagListener)) Then  ' Listener starten
               m_FlagListener = True

               If DebugMode Then
                  m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Port Receive starting at " & SK(gAuftrag.Station).PortReceive.ToString, 0, MyArray)
               End If


               client = New Tiny.UDP.TinyClient()

               client.ClientPort = SK(gAuftrag.Station).PortReceive
               client.Encode = EncodingType.ASCII
               client.Protocol = ProtocolType.Udp
               client.Start()


            End If


            ' Read jobs answer from stored state at once. With AuffrischModus 2 they also register
            ' the variable for pushes from DatenAuswerten or LeereBuffer.
            Select Case gAuftrag.Auftragstyp
               Case Is = 2                            ' Lesen

                  Select Case gAuftrag.GlobalName.ToLower
                     Case Is = "receive"              ' AVPV_STRING_RECEIVE
                        ' ------------------------------
                        ' # EREIGNIS-REGISTER EINSTELLEN
                        ' ------------------------------
                        If gAuftrag.AuffrischModus = 2 Then
                           SK(gAuftrag.Station).EventReceive.GR = gAuftrag.GR
                           SK(gAuftrag.Station).EventReceive.PV = gAuftrag.PV
                           SK(gAuftrag.Station).EventReceive.Anzahl = gAuftrag.Anzahl
                           SK(gAuftrag.Station).EventReceive.Buffer = ""
                           SK(gAuftrag.Station).EventReceive.Aktiv = 1

                        End If

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        ' Returns Anzahl words, capped at 512 bytes, which is 256 words, from the
                        ' accumulated buffer and zero-fills past its end. For example, bytes 12h,
                        ' 34h become 1234h. With an empty buffer, words from 30 on keep the job's
                        ' own values.
                        If SK(gAuftrag.Station).UDPBufferLength > 0 Then
                           bsize = gAuftrag.Anzahl * 2
                           If bsize > 512 Then bsize = 512
                           For i = 0 To bsize - 1 Step 2
                              ByteLow = 0
                              ByteHigh = 0
                              If i < SK(gAuftrag.Station).UDPBufferLength Then
                                 ByteLow = SK(gAuftrag.Station).UDPBuffer(i)
                                 ByteHigh = SK(gAuftrag.Station).UDPBuffer(i + 1)
                              Else
                                 ByteLow = 0
                                 ByteHigh = 0
                              End If

                              ' i is even, so i / 2 is exact and the word lands at 30, 31, and so
                              ' on.
                              MyArray((30 + i / 2)) = B2I(ByteLow, ByteHigh)

                           Next
                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        IsRunning = False

                        Exit Sub

                     Case Is = "status"      ' AVPV_STRING_STATUS
                        ' ------------------------------
                        ' # EREIGNIS-REGISTER EINSTELLEN
                        ' ------------------------------
                        If gAuftrag.AuffrischModus = 2 Then
                           SK(gAuftrag.Station).EventStatus.GR = gAuftrag.GR
                           SK(gAuftrag.Station).EventStatus.PV = gAuftrag.PV
                           SK(gAuftrag.Station).EventStatus.Anzahl = gAuftrag.Anzahl
                           SK(gAuftrag.Station).EventStatus.Wert = 0
                           SK(gAuftrag.Station).EventStatus.Aktiv = 1

                        End If

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        ' Returns the current status word; bit 0 shows that a send or a receive
                        ' push has happened.
                        MyArray(30) = m_Status
                         

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        IsRunning = False
                        Exit Sub

                     Case Is = "receivelength"     ' AVPV_STRING_RECEIVE_LENGTH
                        ' ------------------------------
                        ' # EREIGNIS-REGISTER EINSTELLEN
                        ' ------------------------------
                        If gAuftrag.AuffrischModus = 2 Then
                           SK(gAuftrag.Station).EventReceiveLength.GR = gAuftrag.GR
                           SK(gAuftrag.Station).EventReceiveLength.PV = gAuftrag.PV
                           SK(gAuftrag.Station).EventReceiveLength.Anzahl = gAuftrag.Anzahl
                           SK(gAuftrag.Station).EventReceiveLength.Aktiv = 1

                        End If

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        ' Byte count received since the last clear, at most 4097, so it fits in an
                        ' Int16.
                        MyArray(30) = SK(gAuftrag.Station).UDPBufferLength
                        
                        IsRunning = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub

                  End Select


               Case Is = 3                            ' Schreiben
                  Select Case gAuftrag.GlobalName.ToLower
                     Case Is = "sendlength"
                        ' ------------------------------------------------------------------
                        ' nur Werte zwischenspeichern
                        ' ------------------------------------------------------------------

                        If DebugMode Then
                           m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Sendlength=" & MyArray(30).ToString, 0, MyArray)

                        End If

                        ' The value is only stored. Later sends on this station use exactly this
                        ' many bytes, and 0 returns to the length taken from Anzahl.
                        SK(gAuftrag.Station).Sendlength = MyArray(30)

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        IsRunning = False

                        Exit Sub


                     Case Is = "send"
                        ' =============================================================
                        ' Auftrag: Senden
                        ' =============================================================
                        MyArray(25) = gAuftrag.Anzahl            ' Anzahl 
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        ' Aus Speicherbereich der SPS Array-of-Bytes erzeugen, Buffer()
                        ' aufbereiten...
                       
                        s1 = ""
                        Line = ""
                        ReDim b(gAuftrag.Anzahl * 2)
                        For j = 0 To gAuftrag.Anzahl - 1
                           ' BitConverter yields the low byte first on little-endian hosts, and
                           ' the swap puts the high byte first: word 1234h is sent as 12h, 34h. s1
                           ' collects the same bytes as characters for length trimming.
                           b = BitConverter.GetBytes(MyArray(30 + j))
                           Byte1 = b(0)
                           Byte2 = b(1)

                           b(1) = Byte1
                           b(0) = Byte2
                           b.CopyTo(Buffer, j * 2)
                           s1 = s1 & Chr(Byte2) & Chr(Byte1)
                        Next

                        ' Berechne Datenlänge
                        j2 = gAuftrag.Anzahl * 2 - 1

                        ' With Datenbereich above 0, trailing whitespace characters are dropped:
                        ' words "AB" and "C " give s1 "ABC ", j2 = 2 and three bytes. An all-blank
                        ' payload still sends one byte.
                        If gAuftrag.Datenbereich > 0 Then
                           j2 = s1.TrimEnd().Length - 1
                           If j2 < 0 Then j2 = 0
                        End If


                        ' A stored Sendlength wins: 10 keeps Buffer(0 to 9), so ten bytes are
                        ' sent, and bytes beyond the data are zeros of the fresh buffer.
                        If SK(gAuftrag.Station).Sendlength > 0 Then
                           ReDim Preserve Buffer(SK(gAuftrag.Station).Sendlength - 1)
                        Else
                           ReDim Preserve Buffer(j2)
                        End If

                        If DebugMode Then
                           For j1 = 0 To Buffer.Length - 1
                              Line = Line & Hex(Buffer(j1)) & ","
                           Next
                           Line = "-> [" & SK(gAuftrag.Station).Adresse & ":" & SK(gAuftrag.Station).PortWrite.ToString & "] " & Line
                           m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Line, 0, MyArray)
                        End If

                        ' Goes through the listener's client to the station's resolved address and
                        ' write port, so a listener must already exist.
                        client.Send(Buffer, SK(gAuftrag.Station).Adresse, SK(gAuftrag.Station).PortWrite)

                        IsRunning = False

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        ' Bit 0 marks that a send has happened; the status event fires only if
                        ' this changes the last pushed value.
                        m_Status = m_Status Or 1

                        If SK(gAuftrag.Station).EventStatus.Aktiv = 1 Then
                           If SK(gAuftrag.Station).EventStatus.Wert <> m_Status Then
                              ' Sent only when the status differs from the last reported one.
                              ' Word 0 is the count 4, and word 4 is the new status value.
                              Dim Ereignis(4) As Int16
                              Ereignis(0) = 4
                              Ereignis(1) = SK(gAuftrag.Station).EventStatus.GR
                              Ereignis(2) = SK(gAuftrag.Station).EventStatus.PV
                              Ereignis(3) = SK(gAuftrag.Station).EventStatus.Anzahl
                              Ereignis(4) = m_Status
                              SK(gAuftrag.Station).EventStatus.Wert = m_Status
                              m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, Ereignis)
                           End If
                        End If


                        Exit Sub

                     Case Is = "status"
                        ' Auftrag: Status
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        ' The host sets the status word directly, and a registered status variable
                        ' is pushed when the value changes.
                        m_Status = MyArray(30)

                        If SK(gAuftrag.Station).EventStatus.Aktiv = 1 Then
                           If SK(gAuftrag.Station).EventStatus.Wert <> m_Status Then
                              Dim Ereignis(4) As Int16
                              Ereignis(0) = 4
                              Ereignis(1) = SK(gAuftrag.Station).EventStatus.GR
                              Ereignis(2) = SK(gAuftrag.Station).EventStatus.PV
                              Ereignis(3) = SK(gAuftrag.Station).EventStatus.Anzahl
                              Ereignis(4) = m_Status
                              SK(gAuftrag.Station).EventStatus.Wert = m_Status
                              m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, Ereignis)
                           End If
                        End If

                        IsRunning = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        Exit Sub

                     Case Is = "receive"
                        ' Auftrag: Empfangen
                        ' wird abgearbeitet, sofern gelesene Werte anstehen. Empfangene
                        ' Werte werden mit DRANETRA_Ereignis asynchron an die SPS gemeldet....

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        ' Acknowledges first, then LeereBuffer clears the station buffer and
                        ' pushes zeroed values to registered receive targets.
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        LeereBuffer(gAuftrag.Station)

                        IsRunning = False

                     Case Is = "receivelength"
                        ' Auftrag: ReceiveLength
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        ' Same clear as "receive"; the receive-length push inside LeereBuffer
                        ' happens only when a receive target is registered as well.
                        LeereBuffer(gAuftrag.Station)

                        IsRunning = False
                  End Select
            End Select

            If ModusEvent = False Then
               ' Latched once and never reset in this class.
               If gAuftrag.Datenbereich = 256 Then ModusEvent = True
            End If
         End If

         ' ==========================================================


      Catch ex As Exception
         ' Any failure ends the job with an error code of 10000 plus the phase and no
         ' AuftragFertig.
         IsRunning = False
         m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.Message, 10000 + Fehlerklasse, MyArray)
         Exit Sub
      End Try

      IsRunning = False

   End Sub

   ' #####################################################################################################

   Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
      ' Byte1 becomes the high byte: B2I(12h, 34h) returns 1234h on a little-endian host. The
      ' array has three elements and ToInt16 reads the first two.
      Dim bTemp(2) As Byte
      bTemp(0) = Byte2
      bTemp(1) = Byte1

      Return (System.BitConverter.ToInt16(bTemp, 0))

   End Function

   ''' <summary>
   ''' Returns the low byte in bWert1 and the high byte in bWert2 on a little-endian host, the
   ''' reverse of B2I's parameter order.
   ''' </summary>
   Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
      Dim bTemp(2) As Byte
      bTemp = System.BitConverter.GetBytes(iWert)
      bWert1 = bTemp(0)
      bWert2 = bTemp(1)

   End Sub

   ''' <summary>
   ''' Splits into low and high halves: 00010002h gives w1 = 2 and w2 = 1.
   ''' </summary>
   Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
      Try
         Dim b() As [Byte] = New [Byte](3) {}

         b = System.BitConverter.GetBytes(s)

         w1 = System.BitConverter.ToInt16(b, 0)
         w2 = System.BitConverter.ToInt16(b, 2)
      Catch

      End Try
   End Sub

   ' #####################################################################################################

   Private Sub LeereBuffer(ByVal Station As Integer)
      Dim i As Int32

      ' Resetting the length makes read paths ignore old bytes; only the first 1024 of the 4097
      ' bytes are zeroed below.
      SK(Station).UDPBufferZeiger = 0
      SK(Station).UDPBufferLength = 0                     ' Buffer löschen 
      SK(Station).EventReceiveLength.Wert = 0

      For i = 0 To 1023
         SK(Station).UDPBuffer(i) = 0
      Next

      ' The event array holds the total length in word 0, then GR, PV and count, then the values.
      ' With anz 2, words 4 and 5 are zero and word 0 is 6. A receive-length block adds GR, PV,
      ' Anzahl and 0 at index 6 and raises word 0 to 10.
      If SK(Station).EventReceive.Aktiv = 1 Then

         SK(Station).EventReceive.Buffer = ""

         Dim ereignis() As Int16
         Dim anz As Int32

         anz = SK(Station).EventReceive.Anzahl


         ReDim ereignis(3 + anz + 1)

         ereignis(0) = anz + 4
         ereignis(1) = SK(Station).EventReceive.GR
         ereignis(2) = SK(Station).EventReceive.PV
         ereignis(3) = anz

         For j As Int32 = 0 To anz - 1
            ereignis(4 + j) = 0
         Next

         If SK(Station).EventReceiveLength.Aktiv = 1 Then
            Dim tLeng As Int32
            tLeng = ereignis(0)

            ReDim Preserve ereignis(tLeng + 4)

            ereignis(tLeng) = SK(Station).EventReceiveLength.GR
            ereignis(tLeng + 1) = SK(Station).EventReceiveLength.PV
            ereignis(tLeng + 2) = SK(Station).EventReceiveLength.Anzahl
            ereignis(tLeng + 3) = 0
            ereignis(0) = tLeng + 4
         End If
         m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, ereignis)
      End If
   End Sub

   ' #####################################################################################################

   Private Function String2Array(ByVal Instring As String) As Byte()
      Dim i As Int32
      Dim outarray() As Byte

      ' An empty string gives an empty array; each character's Asc code becomes one byte.
      ReDim outarray(Instring.Length - 1)

      For i = 1 To Instring.Length
         outarray(i - 1) = Asc(Mid(Instring, i, 1))
      Next

      Return outarray

   End Function


   ' #####################################################################################################

   Sub Sleep(ByVal ms As Integer)
      System.Threading.Thread.Sleep(ms)
   End Sub

   ' #####################################################################################################

   Sub Doevents()
      ' Pumps the Windows Forms message queue on the calling thread.
      System.Windows.Forms.Application.DoEvents()
   End Sub

   ' #####################################################################################################

   Public Sub DatenAuswerten(ByVal Station As Integer)
      Dim Byte1, Byte2 As Byte
      Dim i, k As Int32
      Dim s As String

      Try

         ' Runs after each datagram and works on the slot of the current job's station. Each
         ' registered target is reported as a finished read job (word 1 = 2) through
         ' AuftragFertig, tagged with the last job number.
         If SK(gAuftrag.Station).EventReceive.Anzahl > 0 Then

            MyArray(1) = 2  ' Auftragstyp setzen

            MyArray(25) = SK(gAuftrag.Station).EventReceive.Anzahl
            MyArray(13) = SK(gAuftrag.Station).EventReceive.GR
            MyArray(14) = SK(gAuftrag.Station).EventReceive.PV

            k = SK(gAuftrag.Station).EventReceive.Anzahl * 2

            If k > 512 Then k = 512

            ' Clears the target words first, so a short buffer leaves zeros rather than old
            ' values.
            For j As Int32 = 1 To SK(gAuftrag.Station).EventReceive.Anzahl
               MyArray(29 + j) = 0
            Next

            ' The buffer accumulates until cleared, so values come from its start, not from the
            ' newest datagram. It is capped at 256 words.
            For i = 0 To k - 1 Step 2     ' Länge s.o.
               Byte1 = 0   ' Low-Byte Wort
               Byte2 = 0   ' High-Byte Wort

               If i < SK(gAuftrag.Station).UDPBufferLength Then
                  Byte1 = SK(gAuftrag.Station).UDPBuffer(i)
                  Byte2 = SK(gAuftrag.Station).UDPBuffer(i + 1)
               End If


               ' ------- Konvert Byte1,2 in Integer und übergebe als Wert....
               MyArray((30 + i / 2)) = B2I(Byte1, Byte2)
            Next
            m_Status = m_Status Or 1
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

         End If

         If SK(gAuftrag.Station).EventReceiveLength.Anzahl > 0 Then

            MyArray(1) = 2
            MyArray(25) = 1
            MyArray(13) = SK(gAuftrag.Station).EventReceiveLength.GR
            MyArray(14) = SK(gAuftrag.Station).EventReceiveLength.PV

            ' Word 25 = 1 marks a single value, the byte count in the buffer.
            MyArray(30) = SK(gAuftrag.Station).UDPBufferLength

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

         End If

         If SK(gAuftrag.Station).EventStatus.Anzahl > 0 Then
            MyArray(1) = 2
            MyArray(25) = 1
            MyArray(13) = SK(gAuftrag.Station).EventStatus.GR
            MyArray(14) = SK(gAuftrag.Station).EventStatus.PV

            ' The status push always reports 1 here, not m_Status.
            MyArray(30) = 1

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
         End If

         ' Debug dump of the whole accumulated buffer as hex bytes separated by semicolons.
         If DebugMode Then
            If SK(gAuftrag.Station).UDPBufferLength > 0 Then
               s = ""
               For i = 1 To SK(gAuftrag.Station).UDPBufferLength
                  s = s & Hex(SK(gAuftrag.Station).UDPBuffer(i - 1)) & ";"
               Next

               m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "<- " & s, 0, MyArray)
            End If
         End If

      Catch ex As Exception

      End Try

   End Sub

   ' #####################################################################################################

   Private Sub client_AfterReceive(ByVal sender As Object, ByVal e As System.EventArgs) Handles client.AfterReceive
      Dim i As Int32
      Dim s As String = ""

      Dim bLength As Int32

      ' prüfe Länge...
      If client.GetBytes.Length > 0 Then

         ' A datagram is appended only when it is strictly smaller than the free space. With 4000
         ' of 4097 bytes used, a 97-byte datagram is dropped, yet DatenAuswerten still runs and
         ' reports the old contents again.
         If client.GetBytes.Length < SK(gAuftrag.Station).UDPBuffer.Length - SK(gAuftrag.Station).UDPBufferLength Then


            bLength = SK(gAuftrag.Station).UDPBufferLength

            System.Array.Copy(client.GetBytes, 0, SK(gAuftrag.Station).UDPBuffer, bLength, client.GetBytes.Length)

            SK(gAuftrag.Station).UDPBufferLength = bLength + client.GetBytes.Length

            If SK(gAuftrag.Station).UDPBufferLength > SK(gAuftrag.Station).UDPBuffer.Length Then
               SK(gAuftrag.Station).UDPBufferLength = SK(gAuftrag.Station).UDPBuffer.Length
            End If
         End If

         ' Called for every non-empty datagram, including one that did not fit.
         DatenAuswerten(gAuftrag.Station)

      End If

   End Sub

   ' #####################################################################################################

End Class
