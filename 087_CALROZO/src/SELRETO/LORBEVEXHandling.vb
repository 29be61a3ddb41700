' Queues outgoing e-mail, dial-up SMS and GSM-modem SMS messages and sends them one at a time on
' worker threads, and polls a TCP-connected GSM modem for incoming SMS that trigger configured
' actions. StartLORBEVEXServer creates the queue and result list and loads glbConfig from a
' fixed-position INI file. The Send functions enqueue structNachricht records and return their
' number, and CheckLORBEVEXListe starts a dispatcher thread that copies each record into
' glbNachricht and hands it to the matching Generate*AndSend worker, whose outcome lands in
' LORBEVEXResult for State to look up. All modem traffic goes through one socket and one receive
' buffer, and callers check or take the GSM_BinDranFlag busy flag before using it. GSM_INIT reads
' receive rules and starts GSM_Bearbeite, which counts, fetches, matches, acts on and deletes
' stored messages about every 15 seconds.
Imports System.Threading
Imports System.IO.Ports
Imports System.Text
Imports System.Net.Sockets


Namespace SELRETO
''' <summary>
''' Module-level fields are shared by the calling thread, the dispatcher, the worker threads and the
''' receive loop. Only the queue, the result list and the receive buffer are guarded by SyncLock;
''' one worker at a time is ensured by IsRunning and the modem busy flag, so any change to the call
''' order must keep those in step.
''' </summary>
Module LORBEVEXHandling

    ''' <summary>
    ''' One mail client is reused for every e-mail; WithEvents connects its OnResponse, OnError and
    ''' OnStatusChange events to the handlers near the end of the module, and GenerateMailAndSend
    ''' calls Clear on it after each send.
    ''' </summary>
    Dim WithEvents MyMailServer As New SMTP
    ''' <summary>
    ''' FIFO of boxed structNachricht values waiting to be sent. It is Nothing until
    ''' StartLORBEVEXServer runs, which State and the dispatcher treat as not started; Enqueue, Peek
    ''' and Dequeue are done under SyncLock on the queue itself.
    ''' </summary>
    Dim LORBEVEXListe As Queue
    ''' <summary>
    ''' History searched by State. Entries are structure copies, so changing a status means
    ''' replacing the item, as GenerateMailAndSend does; SendEmail drops the oldest entry once more
    ''' than 128 are held and the GSM worker once 1024 are held.
    ''' </summary>
    Dim LORBEVEXResult As ArrayList
    Dim eMailStart As Boolean = False
    ''' <summary>
    ''' True from the moment the dispatcher dequeues a message until its worker finishes; while it
    ''' is set no further message is dequeued, so glbNachricht holds a single message at a time.
    ''' </summary>
    Dim IsRunning As Boolean
    Dim Abort As Boolean
    ''' <summary>
    ''' Last message number handed out; each queued message increments it and 30000 is followed by
    ''' 1, so numbers repeat and State then returns the earliest matching entry.
    ''' </summary>
    Dim GlbNR As Integer = 0
    ''' <summary>
    ''' Message currently being sent, copied field by field from the dequeued record. The worker
    ''' changes its Status, Empaenger and Versuche and re-enqueues it on failure; the mail error
    ''' handler also sets its Status.
    ''' </summary>
    Dim glbNachricht As structNachricht
    ''' <summary>
    ''' Settings loaded by LoadLORBEVEXEinstellungen. The Send functions copy mail and dial-up
    ''' values into each record, while the GSM routines read the GSM_* fields straight from here at
    ''' send time.
    ''' </summary>
    Dim glbConfig As structNachricht
    Dim CheckLORBEVEXListe_Thread As Thread
    ''' <summary>
    ''' Guard that lets CheckLORBEVEXListe start only one dispatcher; the dispatcher clears it on
    ''' every way out, including its Finally.
    ''' </summary>
    Dim CheckLORBEVEXListe_Thread_IsAlive As Boolean = False

    ''' <summary>
    ''' Runs once: a queue that already exists means it has run. The queue and result list are
    ''' created before the INI is read, so they exist even when loading fails and glbConfig stays
    ''' empty. The path is built by concatenation, so m_ProjectFolder must end with a separator;
    ''' GSM_OPENPORT and GSM_INIT call this, so the modem paths load the configuration on first use.
    ''' </summary>
    Public Sub StartLORBEVEXServer()
        If LORBEVEXListe Is Nothing = False Then Exit Sub
        LORBEVEXListe = New Queue
        LORBEVEXResult = New ArrayList
        Dim Filename As String = m_ProjectFolder & "LORBEVEX.INI"
    
        SendDebug("Start LORBEVEX-server")

        Dim OK As Boolean = LoadLORBEVEXEinstellungen(Filename)

    End Sub
    ''' <summary>
    ''' Reads settings by line position, not by key: each ReadLine takes exactly one line, so adding
    ''' or removing a line in the file shifts every later setting. Many lines are read only to be
    ''' skipped. Returns True after filling glbConfig and applying defaults, False when the file is
    ''' missing or reading throws.
    ''' </summary>
    Public Function LoadLORBEVEXEinstellungen(ByVal Filename As String) As Boolean
        Dim sr As IO.StreamReader = Nothing

       
        If System.IO.File.Exists(Filename) = False Then
            ' Fallback for a missing file when the path contains "dotnet": the "\dotnet" segment
            ' is removed and that path tried, e.g. c:\app\dotnet\LORBEVEX.INI becomes
            ' c:\app\lorbevex.ini. The replacement works on the lowercased path, so the retried
            ' name is all lower case.
            If InStr(Filename.ToLower, "dotnet") > 0 Then
                Filename = Replace(Filename.ToLower, "\dotnet", "")
                If System.IO.File.Exists(Filename) = False Then
                    SendDebug("abort LORBEVEX," & Filename & " not found!")
                    Return False
                End If
            Else
                SendDebug("abort LORBEVEX," & Filename & " not found!")
                Return False
            End If

        End If
        Try

            sr = New IO.StreamReader(Filename, System.Text.Encoding.Default)
            Dim S As String = " "
            ' The first line is a header and is discarded.
            S = sr.ReadLine  '0 kommentar "[LORBEVEX.INI]"
            S = sr.ReadLine  '2"[EMail-Comport]"
            ' Val gives 0 for an empty or non-numeric line, which is then replaced by port 1.
            glbConfig.Comport = Val(S)
            If glbConfig.Comport = 0 Then glbConfig.Comport = 1
            S = sr.ReadLine  '3 kommentar "[EMail-Server]"
            S = sr.ReadLine  '4"[EMail-Server]"
            S = sr.ReadLine  '5"[D2Server]"
            glbConfig.D2Server = S
            ' An empty line falls back to the built-in default; VB's "=" also treats a Nothing
            ' string as empty.
            If glbConfig.D2Server = "" Then glbConfig.D2Server = "090032669002"
            S = sr.ReadLine  '6 kommentar "[EMail-ServerIpAdresse]"
            S = sr.ReadLine  '7 "[EMail-ServerIpAdresse]"
            S = sr.ReadLine  '8 "[EMail-ServerIpAdresse]"
            glbConfig.ServerIpAdresse = S
            ''IM EMSERVER IST DER PORT PARAMETRIERBAR
            glbConfig.ServerPort = 25
            S = sr.ReadLine  '9 kommentar "[EMail-Absenderemail]"
            glbConfig.AbsenderEmail = S
            S = sr.ReadLine  '10"[EMail-Absenderemail]"
            glbConfig.Subjekt = S
            S = sr.ReadLine  '11 "[EMail-Pop3Server]"
            glbConfig.Pop3Server = S
            ' A file that ends before this line leaves S as Nothing, so Trim throws and the Catch
            ' returns False with glbConfig only partly filled.
            If S.Trim.Length = 0 Then
            End If
            glbConfig.Pop3Port = 110
            S = sr.ReadLine  '12 "[EMail-Pop3UserBenutzername]"
            glbConfig.UserName = S
            S = sr.ReadLine  '13 "[EMail-Pop3UserPassword]"
            glbConfig.Password = S
            S = sr.ReadLine  '16kommentar "[GSMSMS]"
            S = sr.ReadLine  '17kommentar "[GSMSMS]"
            S = sr.ReadLine  '18kommentar "[GSMSMS]"
            S = sr.ReadLine  '19kommentar "[SMS]"
            glbConfig.Init_AT = S
            If glbConfig.Init_AT = "" Then glbConfig.Init_AT = "AT W1 V1 Q0 X3 S0=0"
            S = sr.ReadLine  '20kommentar "[DIAL]"
            glbConfig.Dial_AT = S
            If glbConfig.Dial_AT = "" Then glbConfig.Dial_AT = "ATDT"
            S = sr.ReadLine  '21kommentar "[HANGUP]"
            glbConfig.HangUP_AT = S
            If glbConfig.HangUP_AT = "" Then glbConfig.HangUP_AT = "ATH"
            S = sr.ReadLine  '22kommentar "[Nebenstelle]"
            glbConfig.Nebenstelle = Val(S)
            S = sr.ReadLine  '23kommentar "[NebenstelleT]"
            glbConfig.NebenstelleT = S
            If glbConfig.NebenstelleT = "" Then glbConfig.NebenstelleT = "0,"
            S = sr.ReadLine  '24kommentar "[Nebenstelle]"
            S = sr.ReadLine  '25kommentar "[AtEsmtp]"
            Dim cz As Integer
            ' Seven further lines are consumed without being stored.
            For cz = 0 To 6
                S = sr.ReadLine
            Next
            S = sr.ReadLine  '33kommentar "[AtEsmtp]"
            S = sr.ReadLine  '34kommentar "[AtEsmtp]"
            S = ""
            S = sr.ReadLine  '35kommentar "[AtEsmtp]"
            ' Only the value 1 switches the mail client to ESMTP in GenerateMailAndSend; any other
            ' value leaves it off.
            glbConfig.ESMTPServer = Val(S)

            S = sr.ReadLine  '36 TCP or SER
            ' GSM_Adresse must be an IP address literal because GSM_OPENPORT passes it to
            ' IPAddress.Parse; the transport itself is fixed to TCP further below whatever this
            ' line says.
            glbConfig.GSM_Adresse = S
            S = sr.ReadLine  '37 Port
            glbConfig.GSM_PORT = S
            'Modemreset:ATZ<CR>AT+<CR>AT+CMGF=1<CR>
            S = sr.ReadLine  '38 Modemreset:ATZ<CR>AT+<CR>
            ' The init strings may hold several commands separated by the literal text <CR>; the
            ' senders split on it and send each piece as its own command line.
            glbConfig.GSM_Init1 = S
            S = sr.ReadLine
            glbConfig.GSM_Init2 = S
            S = sr.ReadLine           '<CR>AT+CMGF=1<CR>AT+CSMP=17,167,0,17<CR>
            glbConfig.GSM_Dial = S
            S = sr.ReadLine '40
            ' This line replaces the HangUP_AT read earlier in the file and also becomes
            ' GSM_Close.
            glbConfig.HangUP_AT = S
            glbConfig.GSM_Close = glbConfig.HangUP_AT
            S = sr.ReadLine '41'
            glbConfig.GSM_GetCredit = S
            S = sr.ReadLine '42
            S = sr.ReadLine '43
            glbConfig.GSM_BackMessage = S
            S = sr.ReadLine
            ' Only a line that trims to exactly "1" switches credit checking on; a missing line
            ' leaves S as Nothing and the guard skips it.
            If S IsNot Nothing AndAlso S.Trim = "1" Then
                glbConfig.Check_For_Credit = True
            End If
            S = sr.ReadLine
            If S IsNot Nothing AndAlso S.Trim = "1" Then
                glbConfig.UseSSL = True
            End If
            
            
            sr.Close()

            ' The modem is always reached over TCP here; GSM_SER False turns off every serial
            ' branch in the GSM routines.
            glbConfig.GSM_TCP = True
            glbConfig.GSM_SER = False
            ' Defaults for empty GSM settings, applied after the file is closed. GSM_GetQuality
            ' has no line in the file, so it always receives the default here.
            If glbConfig.GSM_PORT Is Nothing OrElse glbConfig.GSM_PORT.Length < 1 Then glbConfig.GSM_PORT = "10001"
            If glbConfig.GSM_Init1 Is Nothing OrElse glbConfig.GSM_Init1.Length < 1 Then glbConfig.GSM_Init1 = "AT+CPIN?"
            If glbConfig.GSM_Init2 Is Nothing OrElse glbConfig.GSM_Init2.Length < 1 Then glbConfig.GSM_Init2 = "AT+CMGF=1<CR>AT+CSMP=17,167,0,17"
            If glbConfig.GSM_Dial Is Nothing OrElse glbConfig.GSM_Dial.Length < 1 Then glbConfig.GSM_Dial = "AT+CMGS="
            If glbConfig.GSM_Close Is Nothing OrElse glbConfig.GSM_Close.Length < 1 Then glbConfig.GSM_Close = "ATH"
            If glbConfig.GSM_GetCredit Is Nothing OrElse glbConfig.GSM_GetCredit.Length < 1 Then glbConfig.GSM_GetCredit = "AT+CUSD=1,""*100#"""
            If glbConfig.GSM_GetQuality Is Nothing OrElse glbConfig.GSM_GetQuality.Length < 1 Then glbConfig.GSM_GetQuality = "AT+CSQ"
                        
            If glbConfig.GSM_BackMessage Is Nothing OrElse glbConfig.GSM_BackMessage.Length < 1 Then glbConfig.GSM_BackMessage = "CALLARO" & " -X-"
            glbConfig.GSM_ReadBuffer = ""
            Return True

        Catch ex As Exception

            ' On a read error the reader is closed and False returned; fields read before the
            ' error stay in glbConfig.
            If sr IsNot Nothing Then sr.Close()
            Return False

        End Try


    End Function
    ''' <summary>
    ''' Returns the Status of the entry with this number from LORBEVEXResult, or -1 when the server
    ''' is not started, the list is empty or the number is absent. Values set in this module: 0
    ''' re-queued or failed, 1 waiting or sending, 2 sent, 3 or 3 plus the SMTP error value for mail
    ''' failures.
    ''' </summary>
    Public Function State(ByVal number As Integer) As Integer

        Dim Rec As structNachricht
        If LORBEVEXListe Is Nothing Then Return -1
        If LORBEVEXResult.Count > 0 Then
            SyncLock LORBEVEXResult
                For Each obj As structNachricht In LORBEVEXResult
                    Rec = obj
                    If Rec.NR = number Then
                        Return Rec.Status 'Function Result
                    End If
                Next
            End SyncLock
        End If

        Return -1
    End Function
    ''Multithread von alter Routine Checknmgliste
    Public Sub CheckLORBEVEXListe()

        ' Starts the dispatcher on a new lowest-priority thread unless one is flagged alive, and
        ' returns at once. The Send functions only enqueue, and the dispatcher ends by itself when
        ' the queue runs empty, so this must be called after queuing for sending to begin.
        Try

        ' The flag is set before the thread starts, so a second call in the meantime returns
        ' early.
        If CheckLORBEVEXListe_Thread_IsAlive = True Then Exit Sub
        CheckLORBEVEXListe_Thread_IsAlive = True
        CheckLORBEVEXListe_Thread = New Thread(New ThreadStart(AddressOf CheckLORBEVEXListe_Thread_Function))
        CheckLORBEVEXListe_Thread.Priority = ThreadPriority.Lowest
        CheckLORBEVEXListe_Thread.Start()

        Catch ex As Exception

        End Try
    End Sub
    ''Hauptschleife für die Bearbeitung der Datenbankeinträge lorbevex
    Public Sub CheckLORBEVEXListe_Thread_Function()
        ' Dispatcher loop: every 30 ms it looks at the head of the queue and, when no worker is
        ' running, dequeues it and starts one worker thread for it. It ends when BeendenFlag is
        ' set, the queue is missing or empty, or a GSM message has used up its attempts; every
        ' exit clears the alive flag so CheckLORBEVEXListe can start it again.
        Try

            Do
                Thread.Sleep(30)

                If BeendenFlag = True Then
                    CheckLORBEVEXListe_Thread_IsAlive = False
                    Exit Sub
                End If
                ''Wenn keine lorbevex da ist dann zurück , thread wird vom Aufrufer neu gestartet bei bedarf
                If LORBEVEXListe Is Nothing Then
                    CheckLORBEVEXListe_Thread_IsAlive = False
                    Exit Sub
                End If
                If LORBEVEXListe.Count = 0 Then
                    CheckLORBEVEXListe_Thread_IsAlive = False
                    Exit Sub
                End If
                ' While a worker runs, the loop only sleeps and checks again; the worker clears
                ' IsRunning when it finishes.
                If IsRunning = False Then


                    ''vor abholen aus der queue checken ob genug Credit für gsm vorhanden
                    Dim NF As structNachricht
                    ' Peek returns a copy of the head record without removing it, so a message
                    ' held back for credit or busy reasons stays first in line.
                    SyncLock LORBEVEXListe
                        NF = LORBEVEXListe.Peek
                    End SyncLock
                    Dim BTyp As String = NF.Typ
                    Select Case BTyp
                        Case "GSMSMS", "GSM"
                            If glbConfig.Check_For_Credit = True Then
                                Dim TXT As String = ""
                                Dim GSMCREDIT As Single = GSM_GetCredit(TXT)

                                ' With credit checking on, GSM messages wait while the cached
                                ' credit is below 0.2. GSM_GetCredit returns 0 on its first call
                                ' while its background query runs, so the message is held until a
                                ' query has stored a value of at least 0.2.
                                If GSMCREDIT < 0.2 Then
                                    SendDebug(Now.ToString & " GSM Credit low: " & GSMCREDIT.ToString)
                                    Continue Do
                                End If
                            Else
                            End If


                            ' No GSM message starts while GSM_Bearbeite is reading incoming
                            ' messages, since both use the same modem connection.
                            If GSM_Bearbeite_NachrichtenBuffer = True Then
                                Continue Do
                            End If


                            ' Versuche counts failed attempts carried in the re-queued copy; at 3
                            ' failures (3 > 2) the message is removed and logged to SysLog, and
                            ' the dispatcher ends, so messages behind it wait for the next
                            ' CheckLORBEVEXListe call.
                            If NF.Versuche > 2 Then
                                Dim NF2 As structNachricht
                                SyncLock LORBEVEXListe
                                    NF2 = LORBEVEXListe.Dequeue
                                End SyncLock
                                SendDebug(Now.ToString & " Msg Trying exceed 3 times: " & NF.Empaenger & ":" & NF.Inhalt)
                                ''In der SysLog vermerken daß die Nachricht verloren geht!
                                SysLog(110, "GSM_SMS ERROR ,  MSG can'be delivered to " & NF.Empaenger & ":" & NF.Inhalt, 0, 0, "", "", "", "GSM " & NF.Empaenger)
                                Exit Sub
                            End If
                    End Select

                    ' Waits up to about three seconds for another modem user to clear the busy
                    ' flag; if it is still set the pass is repeated. This wait applies to e-mail
                    ' and dial-up SMS as well.
                    If GSM_BinDranFlag("CheckLORBEVEXListe") = True Then
                        Continue Do
                    End If
                    Dim n As structNachricht
                    SyncLock LORBEVEXListe
                        n = LORBEVEXListe.Dequeue
                    End SyncLock

                    ' IsRunning is set before the worker starts so the next pass does not dequeue
                    ' another message. The record is then copied into glbNachricht one field at a
                    ' time; a field added to structNachricht must be added to this copy too, or
                    ' the worker sees its default.
                    IsRunning = True
                    glbNachricht.Typ = n.Typ
                    glbNachricht.NR = n.NR
                    glbNachricht.Result = n.Result
                    glbNachricht.AbsenderName = n.AbsenderName
                    glbNachricht.AbsenderEmail = n.AbsenderEmail
                    glbNachricht.ServerIpAdresse = n.ServerIpAdresse
                    glbNachricht.ServerPort = n.ServerPort
                    glbNachricht.Pop3Server = n.Pop3Server
                    glbNachricht.Pop3Port = n.Pop3Port
                    glbNachricht.UserName = n.UserName
                    glbNachricht.Password = n.Password
                    glbNachricht.EmpaengerName = n.EmpaengerName
                    glbNachricht.Empaenger = n.Empaenger
                    glbNachricht.Subjekt = n.Subjekt
                    glbNachricht.Inhalt = n.Inhalt
                    glbNachricht.Status = n.Status
                    glbNachricht.ESMTPServer = n.ESMTPServer
                    glbNachricht.D2Server = n.D2Server
                    glbNachricht.Init_AT = n.Init_AT
                    glbNachricht.Dial_AT = n.Dial_AT
                    glbNachricht.HangUP_AT = n.HangUP_AT
                    glbNachricht.Nebenstelle = n.Nebenstelle
                    glbNachricht.NebenstelleT = n.NebenstelleT
                    glbNachricht.Comport = n.Comport
                    glbNachricht.Anhang = n.Anhang

                    glbNachricht.GSM_TCP = n.GSM_TCP
                    glbNachricht.GSM_SER = n.GSM_SER
                    glbNachricht.GSM_Adresse = n.GSM_Adresse
                    glbNachricht.GSM_PORT = n.GSM_PORT
                    glbNachricht.GSM_Init1 = n.GSM_Init1
                    glbNachricht.GSM_Init2 = n.GSM_Init2
                    glbNachricht.GSM_GetCredit = n.GSM_GetCredit
                    glbNachricht.GSM_GetQuality = n.GSM_GetQuality
                    glbNachricht.GSM_Dial = n.GSM_Dial
                    glbNachricht.GSM_Close = n.GSM_Close
                    glbNachricht.GSM_ReadBuffer = n.GSM_ReadBuffer
                    glbNachricht.GSM_BackMessage = n.GSM_BackMessage
                    glbNachricht.Check_For_Credit = n.Check_For_Credit
                    glbNachricht.Versuche = n.Versuche
                    glbNachricht.UseSSL = n.UseSSL

                    ' Typ must be EMAIL, SMS, GSMSMS or GSM: only those start a worker, and only a
                    ' worker clears IsRunning.
                    Select Case glbNachricht.Typ
                        Case "EMAIL"
                            Dim nt As New Thread(AddressOf GenerateMailAndSend)
                            nt.Start()
                        Case "SMS"

                            Dim nt As New Thread(AddressOf GenerateSMSAndSend)
                            nt.Start()

                        Case "GSMSMS", "GSM"

                            Dim nt As New Thread(AddressOf GenerateGSMSMSAndSend)
                            nt.Start()
                         
                            
                    End Select

                End If

                ' Loops while messages remain, so a held-back message is retried every pass.
                If LORBEVEXListe.Count > 0 AndAlso BeendenFlag = False Then Continue Do
                Exit Do
            Loop

            CheckLORBEVEXListe_Thread_IsAlive = False

        Catch ex As ThreadAbortException

        Catch ex As Exception

        Finally
            CheckLORBEVEXListe_Thread_IsAlive = False
        End Try

    End Sub

#Region "GSM-Modul Routinen"

    ''' <summary>
    ''' Serial alternative to the TCP connection, used only while glbConfig.GSM_SER is True.
    ''' </summary>
    Private WithEvents SerialPort As New SerialPort
    ''' <summary>
    ''' TcpClient to the modem. GSM_OPENPORT replaces it with a new connection on every call and
    ''' GSM_ClosePort sets it to Nothing, so each modem operation runs on its own connection.
    ''' </summary>
    Private SK As TcpClient
    Private GSM_Stream As NetworkStream

    ' the receive buffer
    Private bBuffer(20480) As Byte
    ''' <summary>
    ''' Count of valid bytes in bBuffer (20481 bytes, indexes 0 to 20480). The GetBuffer routines
    ''' append at this offset and clamp it to the buffer length, and LeereBuffer resets it to 0
    ''' before each command.
    ''' </summary>
    Private bAnzahl As Integer
    ''' <summary>
    ''' One entry per stored modem message, built by pr_GSM_count as tab-separated index, sender,
    ''' two timestamp parts and text; Nothing when none were listed and reset to a single empty
    ''' entry after each fetch.
    ''' </summary>
    Dim GSM_MessageBuffer() As String
    ''' <summary>
    ''' Time of the last count; GSM_Fetch recounts only when it is more than 15 seconds old.
    ''' </summary>
    Dim Messagebuffer_lastAcess As DateTime
    ''' <summary>
    ''' Ends the GSM_Bearbeite loop at its next pass; set by GSM_Unload or when the loop sees
    ''' BeendenFlag.
    ''' </summary>
    Dim GSM_Beenden As Boolean = False
    ''' <summary>
    ''' Thread running GSM_Bearbeite; GSM_INIT aborts an existing one before starting a new one.
    ''' </summary>
    Dim GSM_TH As Thread

    ''' <summary>
    ''' Busy flag for the shared modem connection, read and written through GSM_BinDranFlag; it is a
    ''' plain Boolean, and only GSM_BinDranBelegen tests and sets it under a lock.
    ''' </summary>
    Private pGSM_BinDranFlag As Boolean = False
    Dim GSM_BinDran_LastName As String = ""
    ''' <summary>
    ''' -1 means the credit was never queried; GSM_GetCredit turns it into 0 on the first call and
    ''' the credit thread stores parsed amounts.
    ''' </summary>
    Dim GSM_GetCredit_Value As Single = -1
    Dim GSM_GetCredit_ValueText As String = ""
    ''' <summary>
    ''' Reading waits for the busy flag: False at once when it is clear, False as soon as it clears,
    ''' True when it is still set after Now.Second has changed three times. Started at 10.9 s, the
    ''' changes at 11, 12 and 13 end the wait after about 2.1 s; started at 10.0 s it takes about 3
    ''' s. Writing sets or clears the flag and records THName, which matters only on write.
    ''' </summary>
    Private Property GSM_BinDranFlag(THName As String) As Boolean
        Get
            If pGSM_BinDranFlag = False Then Return False
            Dim Timeout As Boolean = False
            Dim stopps As Integer = Now.Second
            Dim DoFlag As Boolean = False
            Dim Waitcount As Integer
            Do Until Timeout
                Thread.Sleep(20)
                If stopps <> Now.Second Then
                    Waitcount = Waitcount + 1
                    stopps = Now.Second
                    If Waitcount > 2 Then
                        Timeout = True
                        DoFlag = True
                        Exit Do
                    End If
                End If
                If pGSM_BinDranFlag = False Then Timeout = True : DoFlag = False : Exit Do
            Loop
            Return DoFlag

        End Get
        Set(value As Boolean)
            pGSM_BinDranFlag = value
            If value = False Then
                GSM_BinDran_LastName = ""
            Else
                GSM_BinDran_LastName = THName
            End If
        End Set
    End Property
    ''' <summary>
    ''' Serialises GSM_BinDranBelegen only; code that writes the flag directly does not take this
    ''' lock.
    ''' </summary>
    Private GSM_BinDranLock As New Object
    ''' <summary>
    ''' Takes the busy flag: under the lock it waits as the property getter does and sets the flag
    ''' only if it became clear, returning True. False means another user still holds it and the
    ''' caller must not touch the modem; each True has to be matched later by setting the flag
    ''' False.
    ''' </summary>
    Private Function GSM_BinDranBelegen(ByVal THName As String) As Boolean
        SyncLock GSM_BinDranLock
            If GSM_BinDranFlag(THName) = True Then Return False
            GSM_BinDranFlag(THName) = True
            Return True
        End SyncLock
    End Function
#Region " Sending routine "
    ''' <summary>
    ''' Worker for one GSM message: opens the modem connection, sends the init command lists, then
    ''' for each comma-separated recipient sends the dial command with the quoted number, waits for
    ''' a reply and sends the text ended by Ctrl-Z. A failure at either step re-enqueues a copy for
    ''' that recipient with Versuche raised; the final Status and the record go to LORBEVEXResult.
    ''' It sets the busy flag directly, the dispatcher having waited for it before starting this
    ''' thread.
    ''' </summary>
    Private Sub GenerateGSMSMSAndSend()
        Try

            Dim i As Integer
            Dim AT As String
            Dim comlama() As String
            Dim errorstring As String
            Dim IDERR As Integer
            ' GSM_SendeNachricht makes GSM_GetQuality and GSM_Bearbeite leave the modem alone
            ' until this send ends.
            GSM_SendeNachricht = True
            GSM_BinDranFlag("GenerateGSMSMSAndSend") = True
            glbNachricht.Status = 1

            If GSM_OPENPORT() = True Then
                If glbNachricht.Versuche > 0 Then
                    SendDebug(Now.ToString & " GSM_SMS Send Try(" & (glbNachricht.Versuche + 1).ToString & "):" & glbNachricht.Empaenger & "=" & glbNachricht.Inhalt)
                End If


                errorstring = ""
                LeereBuffer()
                ' Each init string is split on the literal <CR> and every piece is sent and its
                ' reply awaited, e.g. the default GSM_Init2 becomes two commands. Init errors are
                ' only logged, so sending goes on after a failed init command.
                comlama = Split(glbConfig.GSM_Init1, "<CR>")
                For IDERR = 0 To comlama.Length - 1
                    errorstring = ""

                    GSM_Send(comlama(IDERR) & vbCrLf)

                    If Buffer_OK(errorstring) = True Then

                    Else
                        SendDebug("GSM_SMS ERROR Init, " & errorstring)

                    End If
                    LeereBuffer()
                Next


                comlama = Split(glbConfig.GSM_Init2, "<CR>")
                For IDERR = 0 To comlama.Length - 1
                    errorstring = ""

                    GSM_Send(comlama(IDERR) & vbCrLf)

                    If Buffer_OK(errorstring) = True Then

                    Else
                        SendDebug(Now.ToString & " GSM_SMS Init Send ERROR , " & errorstring)

                    End If
                    LeereBuffer()
                Next
                LeereBuffer()


                AT = ""


                Dim Empf() As String
                Dim EMEp As Integer
                ' SendGSMSMS already splits recipients, so this is normally one number; a comma
                ' list still works, one dial per entry.
                Empf = Split(glbNachricht.Empaenger, ",")
                EMEp = Empf.Length
                ' Starts at 1; an accepted number sets 2 and a failure 0, so the stored Status
                ' reflects the last recipient handled. With recipients a and b where a fails and b
                ' is sent, the result is 2.
                Dim OK As Integer = 1
                For i = 0 To EMEp - 1
                    Thread.Sleep(200)

                    LeereBuffer()
                    AT = glbConfig.GSM_Dial & Chr(34) & Empf(i).Trim & Chr(34)
                    GSM_Send(AT & vbCrLf)
                    errorstring = ""
                    ' Buffer_RAW returns True when a reply containing the untrimmed number
                    ' arrives, and also when bytes without ERROR arrived before its timeout; only
                    ' ERROR or silence counts as rejection.
                    If Buffer_RAW(Empf(i), errorstring) = True Then
                        SendDebug(Now.ToString & " GSM ,number acepted " & Empf(i).Trim)
                        OK = 2
                    Else
                        ' On rejection the record is re-queued for this single number with one
                        ' more attempt; glbNachricht is a structure, so Enqueue stores a copy and
                        ' later changes here do not reach it.
                        glbNachricht.Status = 0
                        glbNachricht.Empaenger = Empf(i).Trim
                        glbNachricht.Versuche = glbNachricht.Versuche + 1
                        SendDebug(Now.ToString & " GSM Number Err, RePush Try(" & glbNachricht.Versuche.ToString & "):" & Empf(i).Trim & "=" & glbNachricht.Inhalt & ", " & errorstring)
                        SyncLock LORBEVEXListe

                            LORBEVEXListe.Enqueue(glbNachricht)

                        End SyncLock
                        OK = 0
                        Continue For
                    End If
                    Thread.Sleep(200)
                    LeereBuffer()
                    ' The text goes through ModGlobal.Umlautewandeln, and Chr(26), Ctrl-Z, ends
                    ' the message body in text mode.
                    AT = ModGlobal.Umlautewandeln(glbNachricht.Inhalt) & Chr(26)
                    GSM_Send(AT & vbCrLf)
                    errorstring = ""
                    If Buffer_OK(errorstring) = True Then
                    Else
                        glbNachricht.Status = 0
                        glbNachricht.Empaenger = Empf(i).Trim
                        glbNachricht.Versuche = glbNachricht.Versuche + 1

                        SyncLock LORBEVEXListe

                            LORBEVEXListe.Enqueue(glbNachricht)

                        End SyncLock
                        OK = 0


                        SendDebug(Now.ToString & " GSM_SMS Send ERR RePush Try(" & glbNachricht.Versuche.ToString & "):" & Empf(i) & "=" & glbNachricht.Inhalt & ", " & errorstring)
                        Continue For
                    End If
                    errorstring = ""
                    LeereBuffer()
                    ' A plain AT is sent after each message and its reply read; the outcome does
                    ' not change the status.
                    GSM_Send("AT" & vbCrLf)
                    If Buffer_OK(errorstring) = True Then
                    Else

                    End If


                    LeereBuffer()
                    errorstring = ""

                Next

                GSM_ClosePort()

                glbNachricht.Status = OK 'verschickt


                ' The result list is kept at 1024 entries here: when it is full the oldest is
                ' removed before the new one is added.
                SyncLock LORBEVEXResult
                    If LORBEVEXResult.Count < 1024 Then
                        LORBEVEXResult.Add(glbNachricht)
                    Else
                        LORBEVEXResult.RemoveAt(0)
                        LORBEVEXResult.Add(glbNachricht)
                    End If
                End SyncLock

            Else
                ' When the connection does not open, the record is re-queued as it is with
                ' Versuche unchanged, so this case does not count toward the three-failure limit.
                SendDebug(Now.ToString & " GSM_SMS Send Port Open ERORR RePush:" & glbNachricht.Empaenger & "=" & glbNachricht.Inhalt)
                glbNachricht.Status = 0 'Zurücklegen in die Liste

                SyncLock LORBEVEXListe
                    LORBEVEXListe.Enqueue(glbNachricht)
                End SyncLock
            End If
            ' Clearing IsRunning lets the dispatcher take the next message; the Finally also
            ' clears the busy flag and GSM_SendeNachricht on every path.
            GSM_SendeNachricht = False
            IsRunning = False
            Abort = False
        Catch ex As Exception
            ' An exception re-queues the record as it is, again without counting an attempt.
            SendDebug(Now.ToString & " GSM_SMS Send Exception ERORR RePush:" & glbNachricht.Empaenger & "=" & glbNachricht.Inhalt & ", " & ex.ToString)
            glbNachricht.Status = 0 'Zurücklegen in die Liste

            SyncLock LORBEVEXListe
                LORBEVEXListe.Enqueue(glbNachricht)
            End SyncLock
            IsRunning = False
        Finally
            GSM_BinDranFlag("GenerateGSMSMSAndSend") = False
            GSM_SendeNachricht = False
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns stored modem messages as CRLF-separated lines of tab-separated fields, recounting
    ''' first when this function's last count is more than 10 seconds old; the static LastCount
    ''' starts at DateTime.MinValue, so the first call always counts. While the busy flag stays set
    ''' it returns Nothing, the default of a String function left by Exit Function. DeleteFlag
    ''' deletes all messages on the modem, and the buffer is reset afterwards in every case.
    ''' </summary>
    Public Function GSM_FetchScript(Optional ByVal DeleteFlag As Boolean = False) As String
        Static LastCount As DateTime
        If GSM_BinDranFlag("GSM_FetchScript") = True Then Exit Function
        Dim Sekunden As Long = DateDiff(DateInterval.Second, LastCount, Now)
        Dim Result As String
        If Sekunden > 10 Then
            GSM_count()
            LastCount = Now
        End If
        If GSM_MessageBuffer Is Nothing Then Return ""
        If GSM_MessageBuffer.Length < 1 Then Return ""
        Result = ""
        Dim i As Integer
        For i = 0 To GSM_MessageBuffer.Length - 1
            If GSM_MessageBuffer(i) Is Nothing = False AndAlso GSM_MessageBuffer(i).Trim.Length > 0 Then Result = Result & GSM_MessageBuffer(i) & vbCrLf
        Next
        ' A trailing CRLF is removed only when more text remains, e.g. "a" plus CRLF becomes "a".
        If Right(Result, 2) = vbCrLf AndAlso Result.Length > 2 Then Result = Left(Result, Result.Length - 2)
        Try
            If DeleteFlag = True Then
                ' GSM_Delete(-1) runs only when a first entry exists, and it deletes nothing when
                ' it cannot take the busy flag.
                If GSM_MessageBuffer.Length > 0 AndAlso GSM_MessageBuffer(0) Is Nothing = False Then GSM_Delete(-1)
            End If
        Catch ex As Exception
        End Try
        ' ReDim leaves one Nothing entry, which the loop above skips, so the next call without a
        ' recount returns an empty string.
        ReDim GSM_MessageBuffer(0)
        Return Result
    End Function

    ''' <summary>
    ''' Same as GSM_FetchScript, except that the recount depends on Messagebuffer_lastAcess, which
    ''' pr_GSM_count sets. Right after GSM_count, as in GSM_Bearbeite, that time is under 15 seconds
    ''' old, so the freshly built buffer is returned without another modem query.
    ''' </summary>
    Public Function GSM_Fetch(Optional ByVal DeleteFlag As Boolean = False) As String
        If GSM_BinDranFlag("GSM_Fetch") = True Then Exit Function
        Dim Sekunden As Long = DateDiff(DateInterval.Second, Messagebuffer_lastAcess, Now)
        Dim Result As String
        If Sekunden > 15 Then
            GSM_count()
        End If
        If GSM_MessageBuffer Is Nothing Then Return ""
        If GSM_MessageBuffer.Length < 1 Then Return ""
        Result = ""
        Dim i As Integer
        For i = 0 To GSM_MessageBuffer.Length - 1
            If GSM_MessageBuffer(i) Is Nothing = False AndAlso GSM_MessageBuffer(i).Trim.Length > 0 Then Result = Result & GSM_MessageBuffer(i) & vbCrLf
        Next
        If Right(Result, 2) = vbCrLf AndAlso Result.Length > 2 Then Result = Left(Result, Result.Length - 2)
        Try
            If DeleteFlag = True Then
                If GSM_MessageBuffer.Length > 0 AndAlso GSM_MessageBuffer(0) Is Nothing = False Then GSM_Delete(-1)
            End If
        Catch ex As Exception
        End Try
        ReDim GSM_MessageBuffer(0)
        Return Result
    End Function

    ''' <summary>
    ''' Deletes one stored message by its modem index, or all stored messages for -1. Returns 1 when
    ''' the modem answers OK, otherwise 0, also when the busy flag cannot be taken or the connection
    ''' does not open.
    ''' </summary>
    Public Function GSM_Delete(ByVal DeleteNR As Integer) As Integer
        Dim Result As Integer = 0
        Try
            If GSM_BinDranBelegen("GSM_Delete") Then
                If GSM_OPENPORT() = True Then
                    Dim errorstring As String = ""
                    LeereBuffer()
                    ' AT+CMGD with index 1 and delete flag 4 removes every stored message; any
                    ' other number deletes only that index.
                    If DeleteNR = -1 Then
                        GSM_Send("AT+CMGD=1,4" & vbCrLf)
                    Else
                        GSM_Send("AT+CMGD=" & DeleteNR.ToString & vbCrLf)
                    End If
                    If Buffer_OK(errorstring) = True Then
                        SendDebug(Now.ToString & " GSM_SMS delete buffer OK, ")
                        Result = 1
                    Else
                        SendDebug(Now.ToString & " GSM_SMS ERROR , " & errorstring)
                    End If
                End If
                ' The connection is closed whether or not it opened.
                GSM_ClosePort()
            Else
                SendDebug(Now.ToString & " GSM_SMS DeleteBuffer , cannot open port")
            End If
        Catch ex As Exception
        Finally
            GSM_BinDranFlag("GSM_Delete") = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Sends one raw command while holding the busy flag and returns the matching reply text, or an
    ''' empty string when the flag stays taken. GSM_raw catches its own exceptions, so the flag is
    ''' cleared after it returns.
    ''' </summary>
    Public Function GSM_rawF(ByVal raw As String) As String
        Dim Result As String = ""
        Try
            If GSM_BinDranBelegen("GSM_rawF") Then
                Result = GSM_raw(raw)
                GSM_BinDranFlag("GSM_rawF") = False
            End If
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Sends a command and waits for a reply line starting with its response prefix, made by
    ''' dropping a leading "AT" (any case) and everything from "=" on, then adding ":";
    ''' "AT+CUSD=1,..." gives "+CUSD:" and "AT+CSQ" gives "+CSQ:". Returns the whole buffered text
    ''' once the prefix and a following CRLF appear, "ERROR" on an error reply, or an empty string
    ''' on timeout or without a connection. It does not touch the busy flag; callers take it.
    ''' </summary>
    Public Function GSM_raw(ByVal raw As String) As String
        Dim Result As String = ""
        Try
            If GSM_OPENPORT() OrElse GSM_IsPORTOpen() Then
                Dim errorstring As String = ""
                LeereBuffer()
                GSM_Send(raw & vbCrLf)
                Dim Suche As String = raw
                If Left(Suche, 2).ToLower = "at" Then Suche = Right(Suche, Suche.Length - 2)
                Dim SP As Integer = InStr(1, Suche, "=")
                If SP > 0 Then Suche = Left(Suche, SP - 1)
                Suche = Suche & ":"
                Result = Buffer_RAW_String(Suche, errorstring)
            Else
                SendDebug(Now.ToString & " GSM_SMS ERROR ,  can't open Port")
            End If
            Return Result
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the first number of the +CSQ reply, the signal strength, and caches it: within 3
    ''' seconds of the last query, or while the modem is busy, sending or reading incoming messages,
    ''' the cached value comes back without a query. If the busy flag cannot be taken, or the reply
    ''' cannot be converted, 0 is returned instead.
    ''' </summary>
    Public Function GSM_GetQuality() As Single
        Static LastQualityCheck As DateTime
        Static Quality As Single = 0
        Dim Sekunden As Long = DateDiff(DateInterval.Second, LastQualityCheck, Now)
        If Sekunden < 3 Then Return Quality
        If GSM_BinDranFlag("GSM_GetQuality") = True Then Return Quality
        If GSM_SendeNachricht = True OrElse GSM_Bearbeite_NachrichtenBuffer = True Then Return Quality
        ' The time is stored before querying, so a failed query also blocks new queries for 3
        ' seconds.
        LastQualityCheck = DateTime.Now
        Dim QualityText As String = ""
        Try
            If GSM_BinDranBelegen("GSM_GetQuality") Then
                Try
                    If GSM_OPENPORT() = True Then
                        SendDebug(Now.ToString & " GSM GetQuality ?")
                        Dim errorstring As String = ""
                        LeereBuffer()
                        GSM_Send(glbConfig.GSM_GetQuality & vbCrLf)
                        Dim Antwort As String = ""
                        Antwort = Buffer_OK_Data(errorstring)
                        If Antwort.Length > 0 Then
                            Dim SP1 As Integer = InStr(1, Antwort, "+CSQ:")
                            Dim SP2 As Integer = InStr(1, Antwort, "OK" & vbCrLf)
                            ' Takes the text between "+CSQ:" and "OK"+CRLF; for "+CSQ: 18,99" plus
                            ' CRLF, blank line and "OK" this trims to "18,99", and the split below
                            ' keeps 18. An empty QualityText makes Convert.ToSingle throw, and the
                            ' outer Catch returns 0.
                            QualityText = Mid(Antwort, SP1 + 5, SP2 - SP1 - 5).Trim
                            SendDebug(Now.ToString & " GSM<- GetQuality OK, " & Antwort)
                        Else
                            SendDebug(Now.ToString & " GSM GetQuality ERROR , " & errorstring)
                        End If
                    Else
                        SendDebug(Now.ToString & " GSM GetQualityTCP PORT CLOSED")
                    End If
                    GSM_ClosePort()
                Catch ex As Exception
                Finally
                    GSM_BinDranFlag("GSM_GetQuality") = False
                End Try
                Quality = Convert.ToSingle(Split(QualityText, ",")(0)) ' +CSQ: Empfangsstärke,Bitfehlerrate
                Return Quality
            End If
        Catch ex As Exception
            Return 0
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Background credit query: sends GSM_GetCredit, a USSD request by default, through GSM_raw and
    ''' parses the +CUSD reply. The amount is the text between the ": " after "Guthaben" or
    ''' "Kontostand" and the next " EUR" or "€"; "...Guthaben: 12,34 EUR..." gives "12,34", which
    ''' ConvertString2Double converts for storage. A reply without those markers updates only
    ''' GSM_GetCredit_ValueText, and the cached amount stays as it was.
    ''' </summary>
    Private Sub GSM_GetCreditThread()
        Dim Credit As Single
        Dim CreditString As String = ""
        Credit = 0
        Try
            If GSM_BinDranBelegen("GSM_GetCreditThread") Then
                If GSM_OPENPORT() = True Then
                    Dim errorstring As String = ""
                    LeereBuffer()
                    Dim Antwort As String = ""
                    ' GSM_raw reconnects through GSM_OPENPORT, so the connection opened just above
                    ' is replaced by a new one.
                    Antwort = GSM_raw(glbConfig.GSM_GetCredit)
                    If Antwort.Length > 0 Then
                        Dim SP As Integer = InStr(1, Antwort, "+CUSD:")
                        If SP > 0 Then
                            GSM_GetCredit_ValueText = Antwort
                            Dim SPEur As Integer, SPEuro As Integer, SPGuthaben As Integer, SPKonto As Integer
                            Dim SPEnde As Integer = 0
                            ' Drops SP + 6 characters, i.e. everything through the character after
                            ' "+CUSD:"; with "+CUSD: 0,..." at position 1 the first seven
                            ' characters go.
                            CreditString = Right(Antwort, Antwort.Length - SP - 6).Trim
                            SPEur = InStr(1, CreditString, " EUR")
                            SPEuro = InStr(1, CreditString, "€")
                            SPGuthaben = InStr(1, CreditString, "Guthaben")
                            SPKonto = InStr(1, CreditString, "Kontostand")
                            If SPGuthaben > 0 Or SPKonto > 0 Then
                                If SPGuthaben > 0 Then SP = InStr(SPGuthaben + 1, CreditString, ": ")
                                ' When both words appear, the position after "Kontostand" wins
                                ' because it is computed last; in the same way "€" wins over "
                                ' EUR".
                                If SPKonto > 0 Then SP = InStr(SPKonto + 1, CreditString, ": ")
                                If SP > 0 Then
                                    If SPEur > 0 Then SPEnde = InStr(SP + 1, CreditString, " EUR")
                                    If SPEuro > 0 Then SPEnde = InStr(SP + 1, CreditString, "€")
                                    If SPEnde > 0 Then
                                        CreditString = Mid(CreditString, SP + 2, SPEnde - SP - 2).Trim
                                        Credit = Convert.ToSingle(ConvertString2Double(CreditString))
                                        GSM_GetCredit_Value = Credit
                                        SendDebug(Now.ToString & " Credit Thread for GSM : " & GSM_GetCredit_Value.ToString)
                                    End If
                                End If
                            Else
                            End If
                            SendDebug(Now.ToString & " GSM_SMS GetCredit OK, " & Antwort)
                        End If
                    Else
                        SendDebug(Now.ToString & " GSM_SMS ERROR , " & errorstring)
                    End If
                Else
                    SendDebug(Now.ToString & " GSM GetCredit TCP PORT CLOSED")
                End If
                GSM_ClosePort()
                ' The busy flag is cleared after a normal run and in the Catch; when
                ' GSM_BinDranBelegen fails nothing is queried.
                GSM_BinDranFlag("GSM_GetCreditThread") = False
            End If
        Catch ex As Exception
            GSM_BinDranFlag("GSM_GetCreditThread") = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the cached credit at once and, when due, starts GSM_GetCreditThread to refresh it:
    ''' on the first call (the value -1 becomes 0), then at most every 30 seconds and only when the
    ''' busy flag is clear and incoming messages are not being read. CreditText receives the last
    ''' +CUSD reply text. Because the query runs in the background, the value returned is the one
    ''' from the previous query.
    ''' </summary>
    Public Function GSM_GetCredit(Optional ByRef CreditText As String = "") As Single
        Static LastCreditCheck As DateTime
        Dim Abfragen As Boolean
        Dim Sekunden As Long = DateDiff(DateInterval.Second, LastCreditCheck, Now)
        Abfragen = False
        If GSM_GetCredit_Value = -1 Then
            GSM_GetCredit_Value = 0
            CreditText = ""
            Abfragen = True
        End If
        If Sekunden >= 30 Then
            If GSM_BinDranFlag("GSM_GetCredit") = False AndAlso GSM_Bearbeite_NachrichtenBuffer = False Then Abfragen = True
        End If
        If Abfragen = True Then
            LastCreditCheck = DateTime.Now
            Dim th As New Thread(AddressOf GSM_GetCreditThread)
            th.Start()
        End If
        CreditText = GSM_GetCredit_ValueText
        Return GSM_GetCredit_Value
    End Function

    ''' <summary>
    ''' Opens the modem, sends both init lists again (the default GSM_Init2 selects text mode),
    ''' lists all stored messages and rebuilds GSM_MessageBuffer from the reply. Returns the number
    ''' of messages, or 0 when none were listed; when the connection fails or the reply is empty,
    ''' the old buffer is kept and its length returned.
    ''' </summary>
    Private Function pr_GSM_count() As Integer
        Dim errorstring As String
        Dim Antwort As String
        Dim comlama() As String
        Dim IDERR As Integer
        Dim Anzahl As Integer
        Dim Zeilen() As String
        Dim i As Integer
        Dim Teile() As String
        Dim p As Integer
        If GSM_OPENPORT() = True Then
            Messagebuffer_lastAcess = DateTime.Now
            SendDebug(Now.ToString & " GSM_SMS Count Messages")
            errorstring = ""
            LeereBuffer()
            comlama = Split(glbConfig.GSM_Init1, "<CR>")
            For IDERR = 0 To comlama.Length - 1
                errorstring = ""
                GSM_Send(comlama(IDERR) & vbCrLf)
                If Buffer_OK(errorstring) = True Then
                Else
                    SendDebug(Now.ToString & " GSM_SMS ERROR , " & errorstring)
                End If
                LeereBuffer()
            Next
            comlama = Split(glbConfig.GSM_Init2, "<CR>")
            For IDERR = 0 To comlama.Length - 1
                errorstring = ""
                GSM_Send(comlama(IDERR) & vbCrLf)
                If Buffer_OK(errorstring) = True Then
                Else
                    SendDebug(Now.ToString & " GSM_SMS ERROR , " & errorstring)
                End If
                LeereBuffer()
            Next
            errorstring = ""
            ' Lists every stored message, read or unread; Buffer_OK_Data collects the whole reply
            ' up to the final OK.
            GSM_Send("at+cmgl=""ALL""" & vbCrLf)
            Antwort = Buffer_OK_Data(errorstring)
            If Antwort Is Nothing = False AndAlso Antwort.Length > 0 Then
                Zeilen = Split(Antwort, vbCrLf)
                If GSM_MessageBuffer Is Nothing Then ReDim GSM_MessageBuffer(0)
                ReDim GSM_MessageBuffer(0)
                For i = 0 To Zeilen.Length - 1
                    If Zeilen(i) Is Nothing = False AndAlso Zeilen(i).Trim.Length > 0 Then
                        ' A header must start the line, matched case-sensitively; the line after
                        ' it is taken as the message text by advancing i, so a header at the very
                        ' end gets no text.
                        If Left(Zeilen(i), 6) = "+CMGL:" Then
                            Anzahl = Anzahl + 1
                            ' The array grows by one entry per header; the first header reuses the
                            ' single entry created by the ReDim above.
                            If Anzahl > GSM_MessageBuffer.Length Then ReDim Preserve GSM_MessageBuffer(Anzahl - 1)
                            Teile = Split(Right(Zeilen(i), Zeilen(i).Length - 6), ",")
                            For p = 0 To Teile.Length - 1
                                Select Case p
                                    ' For a header "+CMGL: 2,"REC
                                    ' UNREAD","+100",,"yy/mm/dd,hh:mm:ss"" the comma parts are "
                                    ' 2", the status, the sender, the empty name and the two
                                    ' halves of the timestamp; parts 0, 2, 4 and 5 are kept, each
                                    ' followed by a tab.
                                    Case 0, 2, 4, 5
                                        GSM_MessageBuffer(Anzahl - 1) = GSM_MessageBuffer(Anzahl - 1) & Teile(p) & vbTab
                                End Select
                            Next
                            If i + 1 < Zeilen.Length Then
                                GSM_MessageBuffer(Anzahl - 1) = GSM_MessageBuffer(Anzahl - 1) & Zeilen(i + 1).Trim
                                i = i + 1
                            End If
                        End If
                    End If
                Next
                ' A non-empty reply without headers sets the buffer to Nothing, so the count is 0.
                If Anzahl < 1 Then GSM_MessageBuffer = Nothing
            End If
            GSM_ClosePort()
        Else
            SendDebug(Now.ToString & " GSM Count Messages Error:TCP Port can't be opened")
        End If
        If GSM_MessageBuffer Is Nothing Then Return 0
        Messagebuffer_lastAcess = DateTime.Now
        Return GSM_MessageBuffer.Length
    End Function

    ''' <summary>
    ''' Counts stored messages while holding the busy flag and returns 0 when the flag stays taken.
    ''' pr_GSM_count runs twice, the second pass rebuilding the buffer again, and the count from the
    ''' first pass is returned.
    ''' </summary>
    Public Function GSM_count() As Integer
        Try
            If GSM_BinDranBelegen("GSM_count") Then
                Dim Anzahl As Integer = pr_GSM_count()
                pr_GSM_count()
                GSM_BinDranFlag("GSM_count") = False
                Return Anzahl
            End If
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Closes and drops the TCP client, or closes the serial port when that transport is active;
    ''' errors are swallowed and the result is always False.
    ''' </summary>
    Private Function GSM_ClosePort() As Boolean
        Try
            If glbConfig.GSM_TCP = True Then
                If IsNothing(SK) = False Then
                    Try
                        SK.Close()
                    Catch ex As Exception
                    End Try
                    Try
                        SK = Nothing
                    Catch ex As Exception
                    End Try
                End If
            End If
            If glbConfig.GSM_SER = True AndAlso SerialPort.IsOpen Then
                SerialPort.Close()
                Thread.Sleep(50)
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' For TCP this reports Socket.Connected, which reflects the last send or receive rather than a
    ''' fresh check of the link.
    ''' </summary>
    Private Function GSM_IsPORTOpen() As Boolean
        If glbConfig.GSM_TCP = True Then
            If IsNothing(SK) = False Then
                Return SK.Client.Connected
            Else
                Return False
            End If
        Else
            Return SerialPort.IsOpen
        End If
    End Function

    ''' <summary>
    ''' Loads the configuration if needed, then replaces any TCP client with a new connection to
    ''' GSM_Adresse and GSM_PORT and returns True once connected. An empty address shows a message
    ''' box and returns False; a failed connect, including an address that is not an IP literal or a
    ''' non-numeric port, is logged to debug and SysLog and returns False. With TCP off it returns
    ''' False without opening the serial port.
    ''' </summary>
    Private Function GSM_OPENPORT() As Boolean
        Dim Schritt As Integer
        Try
            StartLORBEVEXServer()
            If glbConfig.GSM_TCP = True Then
                If glbConfig.GSM_Adresse Is Nothing OrElse glbConfig.GSM_Adresse.Length < 1 Then
                    MsgBox("GSM INI corrupt")
                    Return False
                End If
                ' Schritt records progress: 0 new client, 1 created, 2 connected; only 2 returns
                ' True.
                Schritt = 0
                If Schritt = 0 Then
                    If IsNothing(SK) = False Then
                        Try
                            SK.Close()
                        Catch ex As Exception
                        End Try
                        Try
                            SK = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                    SK = New TcpClient
                    Schritt = 1
                    SK.NoDelay = True
                End If
                If Schritt = 1 Then
                    Try
                        SK.Connect(System.Net.IPAddress.Parse(glbConfig.GSM_Adresse), Convert.ToInt32(glbConfig.GSM_PORT))
                        Schritt = 2
                        ' One-second send and receive timeouts are set, except on Windows CE.
                        If Environment.OSVersion.Platform = PlatformID.WinCE Then
                        Else
                            SK.ReceiveTimeout = 1000
                            SK.SendTimeout = 1000
                        End If
                    Catch ex As Exception
                        SendDebug(Now.ToString & " GSM ERROR ,  no connection to " & glbConfig.GSM_Adresse)
                        SysLog(110, "GSM_SMS ERROR ,  no connection to " & glbConfig.GSM_Adresse, 0, 0, "", "", "", "GSM ")
                        Return False
                    End Try
                End If
                If Schritt = 2 Then Return True
                SendDebug(Now.ToString & " GSM ERROR ,  no connection to " & glbConfig.GSM_Adresse)
                SysLog(110, "GSM_SMS ERROR ,  no connection to " & glbConfig.GSM_Adresse, 0, 0, "", "", "", "GSM ")
                Return False
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Polls the receive buffer until searchstring appears with a CRLF after it (returns the whole
    ''' buffered text), "ERROR" appears (returns "ERROR" with the buffer in errorstring; this wins
    ''' when both occur), or Now.Second has changed nine times, about 8 to 9 seconds (returns an
    ''' empty string). Each byte becomes a character through Chr, and each new buffer state is
    ''' logged once.
    ''' </summary>
    Private Function Buffer_RAW_String(ByVal searchstring As String, ByRef errorstring As String) As String
        Thread.Sleep(50)
        Dim Warten As Boolean
        Dim Result As String = ""
        Dim LetzterText As String
        Dim Sekunde As Integer = DateTime.Now.Second
        LetzterText = ""
        Warten = True
        Dim Zaehler As Integer
        Dim Anzahl As Integer
        Dim Puffertext As String
        Dim SP As Integer, SPEnde As Integer, SPError As Integer, i As Integer
        Do While Warten
            If Sekunde <> DateTime.Now.Second Then
                Sekunde = DateTime.Now.Second
                Zaehler = Zaehler + 1
                If Zaehler > 8 Then
                    Result = ""
                    Warten = False
                    errorstring = "timeout"
                    SendDebug(Now.ToString & " GSM ERROR " & errorstring)
                End If
            End If
            GetBuffer()
            If bAnzahl > 0 Then
                Result = ""
                Anzahl = bAnzahl
                Puffertext = ""
                For i = 0 To Anzahl - 1
                    Puffertext = Puffertext & Chr(bBuffer(i))
                Next
                SP = InStr(1, Puffertext, searchstring)
                ' When the search text is absent SP is 0 and the CRLF search starts at 1, but the
                ' test below still needs SP > 0 to finish.
                SPEnde = InStr(SP + 1, Puffertext, vbCrLf)
                SPError = InStr(1, Puffertext, "ERROR")
                If LetzterText <> Puffertext Then
                    SendDebug(Now.ToString & " GSM<- " & Puffertext)
                    LetzterText = Puffertext
                End If
                If SP > 0 AndAlso SPEnde > SP Then
                    Result = Puffertext
                    Warten = False
                End If
                If SPError > 0 Then
                    Result = "ERROR"
                    Warten = False
                    errorstring = Puffertext
                End If
            End If
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Returns True as soon as the buffer holds searchstring and False as soon as it holds "ERROR".
    ''' Otherwise it waits about 8 to 9 seconds; Result becomes True whenever any bytes are
    ''' buffered, so a timeout with unmatched data returns True and only an empty buffer returns
    ''' False with errorstring "timeout".
    ''' </summary>
    Private Function Buffer_RAW(ByVal searchstring As String, ByRef errorstring As String) As Boolean
        Thread.Sleep(50)
        Dim Warten As Boolean
        Dim Result As Boolean = False
        Dim LetzterText As String
        Dim Sekunde As Integer = DateTime.Now.Second
        Warten = True
        LetzterText = ""
        Dim Zaehler As Integer
        Dim Anzahl As Integer
        Dim Puffertext As String
        Dim i As Integer
        Do While Warten
            If Sekunde <> DateTime.Now.Second Then
                Sekunde = DateTime.Now.Second
                Zaehler = Zaehler + 1
                If Zaehler > 8 Then
                    Result = False
                    Warten = False
                    errorstring = "timeout"
                End If
            End If
            GetBuffer()
            If bAnzahl > 0 Then
                Result = True
                Anzahl = bAnzahl
                Puffertext = ""
                For i = 0 To Anzahl - 1
                    Puffertext = Puffertext & Chr(bBuffer(i))
                Next
                If LetzterText <> Puffertext Then
                    SendDebug(Now.ToString & " GSM<- " & Puffertext)
                    LetzterText = Puffertext
                End If
                If InStr(1, Puffertext, searchstring) > 0 Then
                    Result = True
                    Warten = False
                End If
                If InStr(1, Puffertext, "ERROR") > 0 Then
                    Result = False
                    Warten = False
                    errorstring = Puffertext
                End If
            End If
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Collects a full reply: ends on "OK"+CRLF (returns all buffered text), on "ERROR" (returns
    ''' the text and copies it to errorstring), when the buffer is nearly full at 20480 bytes, or
    ''' after eleven changes of Now.Second, about 10 to 11 seconds, with an empty string. Zero bytes
    ''' are turned into spaces in the returned and logged text.
    ''' </summary>
    Private Function Buffer_OK_Data(ByRef errorstring As String) As String
        Dim Warten As Boolean
        Dim Result As String = ""
        Thread.Sleep(50)
        Dim LetzterText As String
        Dim Sekunde As Integer = DateTime.Now.Second
        Warten = True
        LetzterText = ""
        Dim Zaehler As Integer
        Dim Anzahl As Integer
        Dim Puffertext As String
        Dim i As Integer
        Do While Warten
            If Sekunde <> DateTime.Now.Second Then
                Sekunde = DateTime.Now.Second
                Zaehler = Zaehler + 1
                If Zaehler > 10 Then
                    Result = ""
                    Warten = False
                    errorstring = "timeout"
                End If
            End If
            GetBuffer()
            If bAnzahl > 0 Then
                Anzahl = bAnzahl
                Puffertext = ""
                For i = 0 To Anzahl - 1
                    If bBuffer(i) = 0 Then
                        Puffertext = Puffertext & " "
                    Else
                        Puffertext = Puffertext & Chr(bBuffer(i))
                    End If
                Next
                If LetzterText <> Puffertext Then
                    SendDebug(Now.ToString & " GSM<- " & Puffertext)
                    LetzterText = Puffertext
                End If
                ' A nearly full buffer ends the wait with whatever has arrived.
                If bAnzahl >= bBuffer.Length - 1 Then
                    Result = Puffertext
                    Warten = False
                End If
                If InStr(1, Puffertext, "OK" & vbCrLf) > 0 Then
                    Result = Puffertext
                    Warten = False
                    If Right(Puffertext, 4) = "OK" & vbCrLf Then
                        Result = Puffertext
                        Warten = False
                    End If
                End If
                If InStr(1, Puffertext, "ERROR") > 0 Then
                    Result = Puffertext
                    Warten = False
                    errorstring = Puffertext
                End If
            End If
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Waits for a short command reply: True as soon as "OK" appears, False on "ERROR" with the
    ''' text in errorstring. After about 5 to 6 seconds it stops; the result is then True if any
    ''' bytes arrived, and False with "timeout" only for an empty buffer. CR and LF are written as
    ''' &lt;CR&gt; and &lt;LF&gt; in the logged and searched text.
    ''' </summary>
    Private Function Buffer_OK(ByRef errorstring As String) As Boolean
        Thread.Sleep(50)
        Dim Warten As Boolean
        Dim Result As Boolean = False
        Dim LetzterText As String
        Dim Sekunde As Integer = DateTime.Now.Second
        LetzterText = ""
        Warten = True
        Dim Zaehler As Integer
        Dim Anzahl As Integer
        Dim Puffertext As String
        Dim i As Integer
        Do While Warten
            If Sekunde <> DateTime.Now.Second Then
                Sekunde = DateTime.Now.Second
                Zaehler = Zaehler + 1
                If Zaehler > 5 Then
                    Result = False
                    Warten = False
                    errorstring = "timeout"
                End If
            End If
            GetBuffer()
            If bAnzahl > 0 Then
                Result = True
                Anzahl = bAnzahl
                Puffertext = ""
                For i = 0 To Anzahl - 1
                    Select Case bBuffer(i)
                        Case 10
                            Puffertext = Puffertext & "<LF>"
                        Case 13
                            Puffertext = Puffertext & "<CR>"
                        Case Else
                            Puffertext = Puffertext & Chr(bBuffer(i))
                    End Select
                Next
                If LetzterText <> Puffertext Then
                    SendDebug(Now.ToString & " GSM<- " & Puffertext)
                    LetzterText = Puffertext
                End If
                If InStr(1, Puffertext, "OK") > 0 Then
                    Result = True
                    Warten = False
                End If
                If InStr(1, Puffertext, "<CR>") > 0 OrElse InStr(1, Puffertext, "<LF>") > 0 Then
                    Result = True
                End If
                If InStr(1, Puffertext, "ERROR") > 0 Then
                    Result = False
                    Warten = False
                    errorstring = Puffertext
                End If
            End If
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Writes a command to the modem. Over TCP nothing happens without a client, a connection or
    ''' text, write errors are swallowed, and ss.Length bytes are written, so String2Bytes must give
    ''' one byte per character; a 10 ms pause follows each TCP send.
    ''' </summary>
    Private Sub GSM_Send(ByVal ss As String)
        If glbConfig.GSM_TCP = True Then
            Try
                If SK Is Nothing Then Exit Sub
                If SK.Client.Connected = False Then Exit Sub
                If ss Is Nothing OrElse ss.Length < 1 Then Exit Sub
                GSM_Stream = SK.GetStream
                If Environment.OSVersion.Platform = PlatformID.WinCE Then
                Else
                    GSM_Stream.ReadTimeout = 2000
                    GSM_Stream.WriteTimeout = 2000
                End If
                GSM_Stream.Write(String2Bytes(ss), 0, ss.Length)
                SendDebug(Now.ToString & " GSM-> " & ss)
            Catch ex As Exception
            End Try
            Thread.Sleep(10)
        End If
        If glbConfig.GSM_SER = True Then SerialPort.Write(ss)
    End Sub

    ''' <summary>
    ''' Appends newly arrived bytes to bBuffer from the enabled transport; the wait functions call
    ''' it on every poll.
    ''' </summary>
    Private Sub GetBuffer()
        If glbConfig.GSM_TCP = True Then GetBuffer_TCP()
        If glbConfig.GSM_SER = True Then GetBuffer_Seriell()
    End Sub

    ''' <summary>
    ''' Reads all bytes the serial port holds and appends them at bAnzahl; bytes past the 20481-byte
    ''' buffer are dropped and bAnzahl is clamped to its length.
    ''' </summary>
    Private Sub GetBuffer_Seriell()
        Dim Puffer() As Byte
        Dim Anzahl As Integer, Gelesen As Integer, i As Integer
        Try
            If SerialPort.IsOpen = False Then Exit Sub
            Anzahl = SerialPort.BytesToRead
            If Anzahl = 0 Then Exit Sub
            ReDim Puffer(Anzahl - 1)
            SyncLock Puffer
                Gelesen = SerialPort.Read(Puffer, 0, Anzahl)
                If Gelesen > 0 Then
                    For i = 0 To Puffer.Length - 1
                        Try
                            If bAnzahl + i < bBuffer.Length Then
                                bBuffer(bAnzahl + i) = Puffer(i)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    bAnzahl = bAnzahl + Puffer.Length
                    If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length
                End If
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads one chunk of at most 1025 bytes, the size of Puffer, per call when the stream reports
    ''' data, and appends it like the serial version. A socket no longer connected is closed and
    ''' nothing is read; a failed Read leaves Gelesen at 0, so nothing is appended.
    ''' </summary>
    Private Sub GetBuffer_TCP()
        Try
            If SK Is Nothing Then Exit Sub
            If SK.Client.Connected = False Then
                SK.Client.Close()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Dim Offset As Short
        Dim Puffer() As Byte
        Dim Gelesen As Integer
        Dim i As Integer
        Try
            GSM_Stream = SK.GetStream
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Else
                GSM_Stream.ReadTimeout = 2000
                GSM_Stream.WriteTimeout = 2000
            End If
            If GSM_Stream.DataAvailable Then
                ReDim Puffer(1024)
                Try
                    Gelesen = GSM_Stream.Read(Puffer, Offset, Puffer.Length)
                Catch ex As Exception
                End Try
                SyncLock bBuffer
                    For i = 0 To Gelesen - 1
                        Try
                            If bAnzahl + i < bBuffer.Length Then
                                bBuffer(bAnzahl + i) = Puffer(i)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End SyncLock
                ' The clamp keeps bAnzahl at 20481 or less even when bytes were dropped.
                bAnzahl = bAnzahl + Gelesen
                If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True while GenerateGSMSMSAndSend runs; GSM_GetQuality and GSM_Bearbeite keep off the modem
    ''' while it is set.
    ''' </summary>
    Private GSM_SendeNachricht As Boolean 'für RUndtischanzeige
    ''' <summary>
    ''' Receive rules (GSM_Entry_Struct values) loaded by GSM_INIT and checked in file order for
    ''' each incoming message.
    ''' </summary>
    Dim ht_GSM As New ArrayList
    ''' <summary>
    ''' True while GSM_Bearbeite counts, fetches and handles messages; the dispatcher,
    ''' GSM_GetQuality and GSM_GetCredit hold back modem use while it is set.
    ''' </summary>
    Dim GSM_Bearbeite_NachrichtenBuffer As Boolean

#Region " empfang nachricht "
    ''' <summary>
    ''' One receive rule: number, sender and message text to match ("*" matches anything), the
    ''' Action passed to GSM_Aktion, an optional reply text and the comment after "//". Timestamp is
    ''' filled in per incoming message during matching.
    ''' </summary>
    Public Structure GSM_Entry_Struct
        Public Nr As Integer
        Public PhoneNr As String
        Public Messagetext As String
        Public Action As String
        Public BackMessage As String
        Public Timestamp As String
        Public Comment As String
    End Structure

    ''' <summary>
    ''' Loads receive rules from gsm_receive.txt and, when at least one was read, starts
    ''' GSM_Bearbeite on a new thread; a missing file returns without starting it. Lines read
    ''' "Nr:Phone:Text:Action", optionally "§reply" after the action and "// comment" at the end:
    ''' "1:*:alarm:3/10/0/1=1§ok // pump" gives Nr 1, any sender, text "alarm", action "3/10/0/1=1"
    ''' and reply "ok". Lines with fewer than three colons or a non-numeric Nr are skipped.
    ''' </summary>
    Public Sub GSM_INIT()
        Try
            StartLORBEVEXServer()
            Dim config As String
            config = System.IO.Path.Combine(m_ProjectFolder, "gsm_receive.txt")

            If System.IO.File.Exists(config) = False Then
                Exit Sub
            End If
            Dim sr As System.IO.StreamReader
            If IsUniCode(config) Then
                sr = New System.IO.StreamReader(config, System.Text.Encoding.Unicode)
            Else
                sr = New System.IO.StreamReader(config, System.Text.Encoding.Default)
            End If
            Dim S As String = " "

            Dim SP As Integer, SP2 As Integer, SP3 As Integer
            Dim Kommentar As String
            Dim GSM_Eintrag As GSM_Entry_Struct

            Do Until sr.EndOfStream
                Try
                    S = sr.ReadLine
                    If Trim(S) <> "" Then

                        Kommentar = ""
                        SP = InStr(1, S, "//")
                        If SP > 0 Then
                            Kommentar = Right(S, S.Length - SP - 1)
                            S = Left(S, SP - 1)
                        End If
                        SP = InStr(S, ":")
                        If SP > 0 Then
                            SP2 = InStr(SP + 1, S, ":")
                            If SP2 > 0 Then
                                SP3 = InStr(SP2 + 1, S, ":")
                                If SP3 > 0 Then

                                    Try
                                        GSM_Eintrag.Nr = CInt(Left(S, SP - 1))
                                        ' Phone number and text are trimmed and lowercased;
                                        ' GSM_Bearbeite normalises incoming values the same way
                                        ' before comparing.
                                        GSM_Eintrag.PhoneNr = Mid(S, SP + 1, SP2 - SP - 1).Trim.ToLower
                                        GSM_Eintrag.Messagetext = Mid(S, SP2 + 1, SP3 - SP2 - 1).Trim.ToLower
                                        Dim tmp As String = Right(S, S.Length - SP3).Trim.ToLower
                                        Dim sp0 As Integer = InStr(1, tmp, "§")
                                        ' "§" separates the action from a reply text; an empty
                                        ' reply after it takes GSM_BackMessage from the
                                        ' configuration, and no "§" means no reply.
                                        If sp0 > 0 Then
                                            ''Message back
                                            Try
                                                GSM_Eintrag.BackMessage = Right(tmp, tmp.Length - sp0).Trim
                                            Catch ex As Exception
                                            End Try
                                            If GSM_Eintrag.BackMessage Is Nothing OrElse GSM_Eintrag.BackMessage.Length < 1 Then GSM_Eintrag.BackMessage = glbConfig.GSM_BackMessage
                                            Try
                                                tmp = Left(tmp, sp0 - 1).Trim
                                            Catch ex As Exception
                                            End Try
                                        Else
                                            GSM_Eintrag.BackMessage = "" 'Kein string da
                                        End If

                                        GSM_Eintrag.Action = tmp
                                        GSM_Eintrag.Comment = Kommentar
                                        ' Rules with a negative number are not kept.
                                        If GSM_Eintrag.Nr > -1 Then ht_GSM.Add(GSM_Eintrag)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If

                    End If
                Catch ex As Exception
                End Try
            Loop
            sr.Close()
            If ht_GSM.Count > 0 Then
                ' An earlier receive thread is aborted before a new one is started.
                If GSM_TH Is Nothing = False Then GSM_TH.Abort()
                GSM_TH = New Thread(AddressOf GSM_Bearbeite)
                GSM_TH.Start()
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Receive loop: wakes every 10 ms, counts changes of Now.Second and about every 15 seconds,
    ''' when no GSM send runs, counts and fetches stored messages and checks each against every
    ''' rule. Each matching rule runs GSM_Aktion, so one message can trigger several; a matched
    ''' message is deleted from the modem by index, while an unmatched one is logged to SysLog as
    ''' UNKNOWN and stays stored. Replies collected for exact matches are queued with SendGSMSMS and
    ''' the dispatcher started afterwards.
    ''' </summary>
    Private Sub GSM_Bearbeite()
        Dim Sekunde As Integer = Now.Second, Sekunden_Takt As Integer
        Dim Puffer As Integer
        Dim results() As String
        While GSM_Beenden = False
            Try

                ' BeendenFlag ends the loop after the current pass.
                If BeendenFlag = True Then
                    GSM_Beenden = True
                End If
                Thread.Sleep(10)
                If Sekunde = Now.Second Then Continue While
                Sekunde = Now.Second
                Sekunden_Takt = Sekunden_Takt + 1
                ' Sekunden_Takt is not reset while a send runs, so the check happens at the first
                ' second change after the send ends.
                If Sekunden_Takt < 15 Then Continue While
                If GSM_SendeNachricht = True Then Continue While
                Sekunden_Takt = 0

                Dim newmessages As Integer
                GSM_Bearbeite_NachrichtenBuffer = True
                newmessages = GSM_count()
                SendDebug(Now.ToString & " checking GSM MODEM , new messages:" & newmessages.ToString)

                If newmessages > 0 Then

                    results = Split(GSM_Fetch(), vbCrLf)
                    Dim BackMessages As String = ""
                    Dim rest As String
                    Dim Numbe As String
                    Dim Nummer As Integer

                    Dim text As String
                    For Puffer = 0 To results.Length - 1
                        Dim i As Integer
                        Dim fetchline() As String
                        Dim GSM_Eintrag As GSM_Entry_Struct
                        ' Fields are index, sender, timestamp date, timestamp time and text as
                        ' built by pr_GSM_count; lines with fewer than five are ignored.
                        fetchline = Split(results(Puffer), vbTab)
                        If fetchline.Length > 4 Then
                            ' The index keeps the leading space from the header, which
                            ' Convert.ToInt32 accepts; a non-numeric index throws and the Catch
                            ' ends this pass.
                            Nummer = Convert.ToInt32(fetchline(0))
                            text = fetchline(1)
                            ' Quotes are removed and values trimmed and lowercased to match the
                            ' stored rule format.
                            text = Replace(text, Chr(34), "").Trim.ToLower
                            Numbe = fetchline(2) & " " & fetchline(3)
                            Numbe = Replace(Numbe, Chr(34), "")
                            rest = fetchline(4)
                            rest = Replace(rest, Chr(34), "").Trim.ToLower

                            Dim found As Boolean = False

                            If text.Length > 0 Then
                                If rest.Length > 0 Then

                                    For i = 0 To ht_GSM.Count - 1

                                        GSM_Eintrag = ht_GSM(i)
                                        GSM_Eintrag.Timestamp = Numbe

                                        ' A "*" phone matches any sender and a "*" text any
                                        ' message; otherwise values must be equal after
                                        ' normalising.
                                        If GSM_Eintrag.PhoneNr = "*" Then
                                            If GSM_Eintrag.Messagetext = "*" Then
                                                GSM_Aktion(text, rest, GSM_Eintrag.Action, GSM_Eintrag.Timestamp, GSM_Eintrag.Comment)
                                                found = True
                                            Else
                                                If GSM_Eintrag.Messagetext = rest Then
                                                    GSM_Aktion(text, rest, GSM_Eintrag.Action, GSM_Eintrag.Timestamp, GSM_Eintrag.Comment)
                                                    found = True

                                                End If
                                            End If
                                        Else
                                            If GSM_Eintrag.PhoneNr = text Then
                                                If GSM_Eintrag.Messagetext = "*" Then
                                                    GSM_Aktion(GSM_Eintrag.PhoneNr, rest, GSM_Eintrag.Action, GSM_Eintrag.Timestamp, GSM_Eintrag.Comment)
                                                    found = True
                                                Else
                                                    If GSM_Eintrag.Messagetext = rest Then
                                                        'Neu eingebaut: Wenn ein Backmessage Text vorhanden ist, dann diesen zurückschicken
                                                        GSM_Aktion(GSM_Eintrag.PhoneNr, GSM_Eintrag.Messagetext, GSM_Eintrag.Action, GSM_Eintrag.Timestamp, GSM_Eintrag.Comment)
                                                        found = True
                                                        ' A reply is collected only when both phone and text
                                                        ' match exactly, as tab-separated number and text.
                                                        If GSM_Eintrag.BackMessage Is Nothing = False AndAlso GSM_Eintrag.BackMessage.Length > 0 Then
                                                            ''Sende BackMessage
                                                            BackMessages = BackMessages & GSM_Eintrag.PhoneNr & vbTab & GSM_Eintrag.BackMessage & vbCrLf

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                If found = False Then
                                    SysLog(111, "UNKNOWN " & text & " : " & Numbe & " : " & rest, 0, 0, "", "", "", "GSM " & text)
                                Else
                                    ' GSM_Delete needs the busy flag, which GSM_count and
                                    ' GSM_Fetch have already released at this point.
                                    GSM_Delete(Nummer)
                                End If
                            End If
                        End If

                    Next
                    If BackMessages Is Nothing = False Then
                        If BackMessages.Length > 0 Then

                            Dim Backresults() As String = Split(BackMessages, vbCrLf)
                            Dim i As Integer
                            For i = 0 To Backresults.Length - 1
                                If Backresults(i) Is Nothing = False Then
                                    If Backresults(i).Length > 0 Then
                                        Dim conf() As String = Split(Backresults(i), vbTab)
                                        If conf.Length > 1 Then
                                            SendDebug(Now.ToString & " GSM_SMS Send Confirmation to  " & conf(0) & ":" & conf(1))
                                            Dim Zeitstempel As String = "<" & Now.ToString & "> "
                                            ' Each confirmation is prefixed with the current time
                                            ' in angle brackets and queued as a GSM message; the
                                            ' fixed sender text only fills AbsenderName.
                                            Puffer = SendGSMSMS("CALLARO", conf(0), Zeitstempel & conf(1))
                                        End If
                                    End If
                                End If
                            Next
                            ' The dispatcher is started once, after all confirmations are queued.
                            CheckLORBEVEXListe()
                        End If
                    End If

                End If
                GSM_Bearbeite_NachrichtenBuffer = False
            Catch ex As Exception
                SendDebug("GSM_SMS Bearbeite ERROR , " & ex.ToString)
            End Try
        End While

    End Sub
    ''' <summary>
    ''' Logs the event, then reads Eintrag as "group/position/type[/size]=value". The fourth part
    ''' picks the write: 1 goes through IsBit16 and SetBits16 with the third part; 2 to 16 writes a
    ''' 16-bit value; 17 to 32 a 32-bit value; above 32 text of that many bits. A missing or 0
    ''' fourth part, fewer than three parts or nothing after "=" writes nothing. Callers pass a
    ''' field of a local rule copy, so cutting Eintrag at "=" leaves the stored rule unchanged.
    ''' </summary>
    Public Sub GSM_Aktion(ByRef PhoneNR As String, ByRef MText As String, ByRef Eintrag As String, Optional Zeitstempel As String = "", Optional Comment As String = "")
        'suchen nach dem ersten = Zeichen
        SysLog(111, MText & "  " & Eintrag, 0, 0, Eintrag, "", Eintrag, "GSM " & PhoneNR)
        SendDebug(Now.ToString & "  GSM_Aktion : {" & PhoneNR & "} " & MText & "  " & Eintrag)
        Dim Res As Boolean
        Dim Wert As Integer, HVAL As Integer

        Dim tmp As String
        Dim SP As Integer
        ' Everything after the first "=" is the value, the part before it is the address.
        SP = InStr(1, Eintrag, "=")
        tmp = ""
        If SP > 0 Then
            tmp = Right(Eintrag, Eintrag.Length - SP)
            Eintrag = Left(Eintrag, SP - 1).Trim
        End If
        Dim eins() As String
        eins = Split(Eintrag, "/")
        If eins Is Nothing = False AndAlso eins.Length > 2 AndAlso tmp.Length > 0 Then
            Dim grp As Integer
            Dim BitPosition As Integer
            Dim iType As Integer
            Dim iResult As Integer
            ' These string-to-Integer conversions are implicit; a non-numeric part throws and the
            ' caller's handler catches it.
            grp = eins(0)
            BitPosition = eins(1)
            iType = eins(2)
            If eins.Length > 3 Then
                iResult = eins(3)
            End If
          
            Try
                HVAL = Integer.Parse(tmp, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
            Catch ex As Exception
            End Try
            ' For "3/10/2/1=1" the current state from IsBit16 becomes 1 when True (CInt(True) is
            ' -1, Abs gives 1); only when that differs from the requested 1 is the result of
            ' SetBits16 written back as a 16-bit value.
            If iResult = 1 Then
                Res = IsBit16(VDF(grp, BitPosition).Wert, CByte(iType))
                HVAL = Math.Abs(CInt(Res))
                Wert = SetBits16(Convert.ToInt16(VDF(grp, BitPosition).Wert), Convert.ToInt16(tmp), Convert.ToByte(iType), Convert.ToByte(iResult))
                If HVAL <> CDbl(tmp) Then 'value have been changed
                    Dim PVA As PVADR
                    PVA.GR = Convert.ToInt16(grp)
                    PVA.PV = Convert.ToInt16(BitPosition)
                    PVA.BitAnzahl = 16
                    SchreibePV16(Convert.ToInt16(Wert), PVA, -1)
                End If
            ElseIf iResult > 1 AndAlso iResult < 17 Then
                ' Written only when the current value differs, e.g. current 5 and "=5" writes
                ' nothing.
                Wert = VDF(grp, BitPosition).Wert
                HVAL = CInt(tmp)
                If Wert <> HVAL Then
                    Dim PVA As PVADR
                    PVA.GR = Convert.ToInt16(grp)
                    PVA.PV = Convert.ToInt16(BitPosition)
                    PVA.BitAnzahl = 16
                    SchreibePV16(Convert.ToInt16(HVAL), PVA, -1)
                End If
            ElseIf iResult > 16 AndAlso iResult < 33 Then
                Dim PVA As PVADR
                PVA.GR = Convert.ToInt16(grp)
                PVA.PV = Convert.ToInt16(BitPosition)
                PVA.BitAnzahl = 32
                ' "=2.5" is written as a real and "=25" as a number; CSng and CDbl parse with the
                ' current culture.
                If InStr(tmp, ".") > 0 Then
                    SchreibePVReal(CSng(tmp), PVA)
                Else
                    SchreibePV(CDbl(tmp), PVA)
                End If
            ElseIf iResult > 32 Then
                Dim Iwert As String = ""
                Dim PVA As PVADR
                PVA.GR = Convert.ToInt16(grp)
                PVA.PV = Convert.ToInt16(BitPosition)
                PVA.BitAnzahl = Convert.ToInt16(iResult)
                ' With the value "buffer", sender, timestamp and text are put in front of the
                ' existing text and the result cut to iResult \ 8 characters, e.g. 256 keeps 32;
                ' any other value writes "sender : text" uncut.
                If tmp.ToLower = "buffer" Then
                    Iwert = LeseASCII(PVA, -1, True)
                    Iwert = PhoneNR & " : " & Zeitstempel & " : " & MText & vbCrLf & Iwert
                    Iwert = Left(Iwert, iResult \ 8)
                Else
                    Iwert = PhoneNR & " : " & MText
                End If
                SchreibeASCII(Iwert, PVA, -1)
            End If
        End If
        

    End Sub

#End Region

    ''' <summary>
    ''' Stops GSM_Bearbeite after its current pass; nothing here waits for the thread.
    ''' </summary>
    Public Sub GSM_Unload()
        GSM_Beenden = True
    End Sub

    ''' <summary>
    ''' Discards received data before a command so the next wait reads only the new reply: zeroes
    ''' the first 1024 bytes and resets bAnzahl to 0 under the lock GetBuffer_TCP also takes.
    ''' </summary>
    Public Sub LeereBuffer()
        SyncLock bBuffer

            Try
                Array.Clear(bBuffer, 0, 1024)
                bAnzahl = 0
            Catch ex As Exception

            End Try
        End SyncLock

    End Sub

#End Region

    ''' <summary>
    ''' Worker for dial-up SMS: passes the modem settings from glbConfig, with the record's
    ''' recipient and text, to ExecuteSendSMS, then records the message in LORBEVEXResult with
    ''' Status 2; this path does not trim the list.
    ''' </summary>
    Private Sub GenerateSMSAndSend()
        glbNachricht.Status = 1
        ExecuteSendSMS(glbConfig.Comport, glbConfig.Dial_AT, glbConfig.HangUP_AT, glbConfig.Nebenstelle, glbConfig.NebenstelleT, _
        glbConfig.Init_AT, glbConfig.D2Server, glbNachricht.Empaenger, glbNachricht.Inhalt)
        glbNachricht.Status = 2
        SyncLock LORBEVEXResult
            LORBEVEXResult.Add(glbNachricht)
        End SyncLock
        IsRunning = False
        Abort = False
    End Sub
    Private Sub GenerateMailAndSend()
        Dim Res As String = ""
        Try

            MyMailServer.Server = glbNachricht.ServerIpAdresse
            MyMailServer.Timeout = 30
            MyMailServer.Port = glbNachricht.ServerPort

            MyMailServer.ESMTP = False
            If glbNachricht.ESMTPServer = 1 Then
                MyMailServer.ESMTP = True
            End If


            MyMailServer.From = glbNachricht.AbsenderEmail
            MyMailServer.FromName = glbNachricht.AbsenderName

            MyMailServer.Pop3ServerAdress = glbNachricht.Pop3Server
            MyMailServer.Pop3Port = glbNachricht.Pop3Port
            MyMailServer.UserName = glbNachricht.UserName
            MyMailServer.Password = glbNachricht.Password

            MyMailServer.Recipient = glbNachricht.Empaenger
            MyMailServer.Subject = glbNachricht.Subjekt


            Dim SP As Integer = 0
            Dim Dateiname As String = ""
            ' For "Hello@Text=c:\t.txt" SP is 6, and Right keeps the length minus 11 characters,
            ' i.e. "c:\t.txt", while the body becomes "Hello". This marker is matched
            ' case-sensitively, "@File=" is not.
            SP = InStr(1, glbNachricht.Inhalt, "@Text=")
            If SP > 0 Then
                Dateiname = Right(glbNachricht.Inhalt, glbNachricht.Inhalt.Length - SP - 5)
                glbNachricht.Inhalt = Left(glbNachricht.Inhalt, SP - 1)
                If System.IO.File.Exists(Dateiname) = True Then
                    glbNachricht.Inhalt = glbNachricht.Inhalt & vbCrLf

                    Dim sr As System.IO.StreamReader
                    If IsUniCode(Dateiname) Then
                        sr = New System.IO.StreamReader(Dateiname, System.Text.Encoding.Unicode)
                    Else
                        sr = New System.IO.StreamReader(Dateiname, System.Text.Encoding.Default)
                    End If
                    Dim S As String = " "
                    Do Until S Is Nothing
                        S = sr.ReadLine
                        glbNachricht.Inhalt = glbNachricht.Inhalt & S & vbCrLf
                    Loop
                    sr.Close()
                End If
                Dateiname = ""
            End If

            ' The search runs on the already expanded body, so an "@File=" line inside the
            ' appended file also takes effect.
            SP = InStr(1, glbNachricht.Inhalt.ToLower, "@File=".ToLower)
            If SP > 0 Then
                Dateiname = Right(glbNachricht.Inhalt, glbNachricht.Inhalt.Length - SP - 5)
                glbNachricht.Inhalt = Left(glbNachricht.Inhalt, SP - 1)
            End If
            MyMailServer.MessageText = glbNachricht.Inhalt

            If Dateiname.Length > 0 Then 'Attachments
                Dim dateinamen() As String
                dateinamen = Split(Dateiname, ";")
                Dim i As Integer
                For i = 0 To dateinamen.Length - 1
                    If System.IO.File.Exists(dateinamen(i)) = True Then
                        MyMailServer.AddAttachment(dateinamen(i))
                    End If
                Next
            End If

            Dim UseSSL As Boolean = False
            If glbNachricht.UseSSL = True Then UseSSL = True
            Dim N As Integer
            Dim ErrorResult As SMTP.SMTPErrors
            Try
                ' An exception from Send leaves ErrorResult at its initial value; the event
                ' handlers may already have set Status and Abort on glbNachricht.
                ErrorResult = MyMailServer.Send(UseSSL)

            Catch ex As Exception

            End Try

            If ErrorResult = SMTP.SMTPErrors.NoError Then
                Res = "Done try sending = " & ErrorResult.ToString
                glbNachricht.Status = 2
            Else
                Res = "Error sending = " & ErrorResult.ToString
                ' Success stores 2; failures store 3 plus the numeric SMTPErrors value.
                glbNachricht.Status = 3 + ErrorResult
            End If

            SyncLock LORBEVEXResult
                ' Only the first entry with this NR is updated; it has to be written back because
                ' the list holds structure copies.
                For N = 0 To LORBEVEXResult.Count - 1
                    Dim NewMsg As structNachricht
                    NewMsg = LORBEVEXResult.Item(N)
                    If NewMsg.NR = glbNachricht.NR Then
                        NewMsg.Status = glbNachricht.Status
                        LORBEVEXResult.Item(N) = NewMsg
                        Exit For
                    End If
                Next
            End SyncLock
            MyMailServer.Clear()
            IsRunning = False
            Abort = False

        Catch ex As Exception
            ' After an exception Res is still empty, which SendDebug ignores.
            MsgBox("Error GenerateMail " & vbCrLf & ex.ToString)
        End Try
        SendDebug(Res)
    End Sub


    ''' <summary>
    ''' Queues a dial-up SMS with the configured modem settings and returns its number. It neither
    ''' checks the queue limit nor starts the dispatcher, needs StartLORBEVEXServer to have created
    ''' the queue, and Absender must not be Nothing.
    ''' </summary>
    Public Function SendSMS(ByVal Absender As String, ByVal EmpaengerNR As String, ByVal Nachricht As String) As Integer

        Dim NF As structNachricht
        NF.Typ = "SMS"
        NF.D2Server = glbConfig.D2Server
        NF.Dial_AT = glbConfig.Dial_AT
        NF.HangUP_AT = glbConfig.HangUP_AT
        NF.Init_AT = glbConfig.Init_AT
        NF.NebenstelleT = glbConfig.NebenstelleT
        NF.Nebenstelle = glbConfig.Nebenstelle
        NF.Empaenger = EmpaengerNR

        ' An empty sender leaves AbsenderName as Nothing.
        If Absender.Length > 0 Then
            NF.AbsenderName = Absender
        End If
        NF.Inhalt = Nachricht
        ' Numbers wrap: 30000 is followed by 1.
        GlbNR = GlbNR + 1
        If GlbNR > 30000 Then GlbNR = 1
        NF.NR = GlbNR

        SyncLock LORBEVEXListe
            LORBEVEXListe.Enqueue(NF)
        End SyncLock
        Return GlbNR

    End Function
    ''' <summary>
    ''' Queues one GSM message per comma-separated recipient, spaces removed, each under its own
    ''' number, and returns the last one: "111 22, ,333" queues "11122" and "333" as n+1 and n+2 and
    ''' returns n+2. Returns -1 when more than 1024 messages wait and 0 for an empty recipient; when
    ''' every entry is blank the current GlbNR comes back unchanged. GSM settings are not copied;
    ''' the worker reads them from glbConfig.
    ''' </summary>
    Public Function SendGSMSMS(ByVal Absender As String, ByVal EmpaengerNR As String, ByVal Nachricht As String) As Integer
        ' Checked first, so the queue must already exist.
        If LORBEVEXListe.Count > 1024 Then
            SendDebug(Now.ToString & " Buffer for messages too high (1024)!!! ")
            Return -1
        End If
        Dim NF As structNachricht
        NF.Typ = "GSMSMS"
        If EmpaengerNR Is Nothing Then Return 0
        If EmpaengerNR.Length < 1 Then Return 0
        NF.Dial_AT = glbConfig.Dial_AT
        NF.HangUP_AT = glbConfig.HangUP_AT
        NF.Init_AT = glbConfig.Init_AT
        NF.NebenstelleT = glbConfig.NebenstelleT
        NF.Nebenstelle = glbConfig.Nebenstelle
        NF.Empaenger = EmpaengerNR

        If Absender.Length > 0 Then
            NF.AbsenderName = Absender
        End If
        NF.Inhalt = Nachricht
        ''Jetzt unterteilen in Kommaliste für pro Empfänger eine Nachricht!
        Dim Empf() As String = Split(EmpaengerNR, ",")
        If Empf.Length > 0 Then
            Dim i As Integer
            For i = 0 To Empf.Length - 1
                NF.Empaenger = Empf(i).Trim
                NF.Empaenger = Replace(NF.Empaenger, " ", "")
                If NF.Empaenger.Length > 0 Then
                    GlbNR = GlbNR + 1
                    If GlbNR > 30000 Then GlbNR = 1
                    NF.NR = GlbNR
                    SyncLock LORBEVEXListe
                        LORBEVEXListe.Enqueue(NF)
                    End SyncLock
                End If
            Next
        End If
        Return GlbNR

    End Function
    ''' <summary>
    ''' Queues an e-mail and also adds a Status 1 copy to LORBEVEXResult so State reports it as
    ''' waiting until GenerateMailAndSend updates it. A non-empty Absender becomes both sender
    ''' address and name; otherwise the configured values are used. Returns 0 when more than 1024
    ''' messages wait.
    ''' </summary>
    Public Function SendEmail(ByVal Absender As String, ByVal EmpaengerEmail As String, ByVal Nachricht As String) As Integer

        Dim NF As structNachricht
        If LORBEVEXListe.Count > 1024 Then SendDebug("Mailbuffer >1024, no mail accepted !") : Return 0
        NF.Typ = "EMAIL"
        If Absender.Length > 0 Then
            NF.AbsenderEmail = Absender
            NF.AbsenderName = Absender
        Else
            NF.AbsenderEmail = glbConfig.AbsenderEmail
            NF.AbsenderName = glbConfig.AbsenderName
        End If
        NF.Empaenger = EmpaengerEmail
        Nachricht = Nachricht.Trim
        ' The trimmed message is split at the first "|": "Alarm|Pump failed" gives subject "Alarm"
        ' and text "Pump failed"; without "|" the configured subject is used.
        Dim SP As Integer = InStr(1, Nachricht, "|")
        If SP > 0 Then
            NF.Subjekt = Left(Nachricht, SP - 1)
            NF.Inhalt = Right(Nachricht, Nachricht.Length - SP)
        Else
            NF.Subjekt = glbConfig.Subjekt
            NF.Inhalt = Nachricht
        End If

        NF.Pop3Server = glbConfig.Pop3Server
        NF.Pop3Port = glbConfig.Pop3Port
        NF.UserName = glbConfig.UserName
        NF.Password = glbConfig.Password
        NF.ServerPort = glbConfig.ServerPort
        NF.ServerIpAdresse = glbConfig.ServerIpAdresse
        NF.ESMTPServer = glbConfig.ESMTPServer
        NF.UseSSL = glbConfig.UseSSL
        GlbNR = GlbNR + 1
        If GlbNR > 30000 Then GlbNR = 1
        NF.NR = GlbNR

        SyncLock LORBEVEXListe
            LORBEVEXListe.Enqueue(NF)
        End SyncLock
        ''Queue runs from first to last, so the oldes messages are at the beginning of queue


        NF.Status = 1 'Waiting in line wird beim check automatisch gesetzt
        ' Status is set after the Enqueue, so only this result entry carries 1 while the queued
        ' copy keeps 0. The oldest entry is dropped once more than 128 are held, so this step
        ' leaves at most 129.
        SyncLock LORBEVEXResult
            If LORBEVEXResult.Count > 128 Then
                LORBEVEXResult.RemoveAt(0)
            End If
            LORBEVEXResult.Add(NF)
        End SyncLock


        Return GlbNR


    End Function

    ''' <summary>
    ''' Logs every server response the mail client reports.
    ''' </summary>
    Public Sub MyMailServer_OnResponse(ByVal strResponse As String) Handles MyMailServer.OnResponse

        Dim Resp As String = ""
        Try
            Resp = strResponse
        Catch ex As Exception
            Resp = "Error OnResonse " & ex.ToString
        End Try
        SendDebug(Now.ToString & " MyMailServer OnResponse:" & Resp)
    End Sub
    ''' <summary>
    ''' Marks the current message with Status 3 and sets Abort; GenerateMailAndSend afterwards
    ''' overwrites Status from the value Send returns.
    ''' </summary>
    Public Sub MyMailServer_OnError(ByVal strErrorMsg As String, ByVal enumError As SMTP.SMTPErrors) Handles MyMailServer.OnError
        Dim Resp As String = ""
        Try
            glbNachricht.Status = 3
            Resp = strErrorMsg
            Abort = True
        Catch ex As Exception
            Resp = "Error OnError " & ex.ToString
        End Try
        SendDebug(Now.ToString & " MyMailServer Error:" & Resp)
    End Sub


    ''' <summary>
    ''' Turns each known progress state into a text for the debug log and pauses 20 ms for it; an
    ''' unknown state logs only the prefix.
    ''' </summary>
    Public Sub MyMailServer_OnStatusChange(ByVal s As SMTP.SMTPStatus) Handles MyMailServer.OnStatusChange
        Dim Resp As String = ""
        Try

            Select Case s
                Case SMTP.SMTPStatus.StatusConnect
                    'The Mailserver minds what I'm saying
                    Resp = "Connection Made"
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusBCCRecipients
                    Resp = "Sending BCC Recipients"
                    'Bcc-Fields are hidden 
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusCCRecipients
                    Resp = "Sending CC Recipients"
                    'Recipients on Cc-field
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusEndFileEncode
                    Resp = "File Encoding Completed"
                    'All attachments have been added
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusEndMessage
                    Resp = "Sending Message Complete"
                    Thread.Sleep(20)
                    'I have nothing more to say
                Case SMTP.SMTPStatus.StatusStartFileEncode
                    Resp = "Starting File Encoding"
                    'Starting attached files
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusStartMessage
                    Resp = "Start of sending messages"
                    'Mail Server is ready to listen 
                    Thread.Sleep(20)
                Case SMTP.SMTPStatus.StatusTORecipients
                    Resp = "Sending To Recipients"
                    'Recipients on To-field
                    Thread.Sleep(20)
            End Select
        Catch ex As Exception
            Resp = "Error Onstatus: " & ex.ToString
        End Try
        SendDebug(Now.ToString & " MyMailServer :" & Resp)

    End Sub

    ''' <summary>
    ''' Writes to the debug output only while DebugModem is set: characters below code 30, CR and LF
    ''' among them, become spaces, the text is trimmed and passed to DebugMeldung with level 3.
    ''' Blank texts are dropped and errors ignored.
    ''' </summary>
    Private Sub SendDebug(Debugtext As String) ''für alle debugs in diesem Modul
        Try
            If DebugModem = False Then Exit Sub
            If Trim(Debugtext).Length = 0 Then Exit Sub
            Dim i As Integer
            For i = 1 To Debugtext.Length
                If Asc(Mid(Debugtext, i, 1)) < 30 Then
                    Mid(Debugtext, i, 1) = " "
                End If
            Next
            Debugtext = Debugtext.Trim
            DebugMeldung(Debugtext, 3)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One queued message together with the transport settings it is sent with. Being a structure,
    ''' it is copied on every Enqueue, Peek, Dequeue, Add and item read. Versuche counts failed GSM
    ''' attempts, and NR is the number returned to the caller and searched by State.
    ''' </summary>
    Public Structure structNachricht
        Public Typ As String
        Public NR As Integer
        Public Result As Integer
        Public AbsenderName As String
        Public AbsenderEmail As String
        Public ServerIpAdresse As String
        Public ServerPort As Integer
        Public Pop3Server As String
        Public Pop3Port As Integer
        Public UserName As String
        Public Password As String
        Public EmpaengerName As String
        Public Empaenger As String
        Public Subjekt As String
        Public Inhalt As String
        Public Status As Integer
        Public ESMTPServer As Integer
        Public D2Server As String
        Public Init_AT As String
        Public Dial_AT As String
        Public HangUP_AT As String
        Public Nebenstelle As Integer
        Public NebenstelleT As String
        Public Comport As Integer
        Public Anhang As String
        Public UseSSL As Boolean
        Public GSM_TCP As Boolean
        Public GSM_SER As Boolean
        Public GSM_Adresse As String
        Public GSM_PORT As String
        Public GSM_Init1 As String
        Public GSM_Init2 As String
        Public GSM_GetCredit As String
        Public GSM_GetQuality As String
        Public GSM_Dial As String
        Public GSM_Close As String
        Public GSM_ReadBuffer As String
        Public GSM_BackMessage As String
        Public Check_For_Credit As Boolean
        Public Versuche As Integer
    End Structure

End Module
End Namespace
