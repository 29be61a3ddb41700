' Talks to PLC stations over TCP port 102 as a driver object that the host calls through
' iDRANETRA_Type. DRANETRA_INIT reads each station's address and rack/position settings from
' S7_ISO_ON_TCP.INI next to the assembly, then drops any open connections. DRANETRA_Auftrag takes
' one job at a time from the host array into gAuftrag and MyArray and hands it to GoForGold.
' GoForGold connects, sends two init telegrams and then a read or write request built by
' Leseauftrag or schreibauftrag. Results and errors go back through HostCallBack, which the host
' must set before jobs run, since most paths call it without a null check. FehlerStation keeps a
' status word and an error counter per station, and the host can read and write both through two
' reserved variable names.
Option Strict Off
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Schnittstellen

Public Class DRANETRA_Type
  Implements iDRANETRA_Type

#Region " own structure-definition "

#Region " Defining a HostCallBack "
  ''' <summary>
  ''' Backing field for HostCallBack; every completion, trace and error message of the driver goes
  ''' through this object.
  ''' </summary>
  Dim m_DRANETRA_Status As iDRANETRA_Status
  Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
    Get
      Return m_DRANETRA_Status
    End Get
    Set(ByVal Value As iDRANETRA_Status)
      m_DRANETRA_Status = Value
    End Set
  End Property
#End Region

  Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
    Get
      Return Version
    End Get
  End Property

  ''' <summary>
  ''' Shared 301-element result buffer passed to every callback: element 13 holds GR, 14 holds PV,
  ''' 25 the word count (-1 on failure, 0 for a suspended station) and data words start at 30.
  ''' </summary>
  Private MyArray(300) As Short
#End Region

#Region " Declaration of general Variables"

  ''' <summary>
  ''' Job number of the latest job; NotifyError also reports under this number.
  ''' </summary>
  Private m_AuftragNR As Short
  Private Const Version As String = "V1.2.18 S7 ISO on TCPIP"
  Private m_KanalNR As Short
  Dim FlagErrorStatusAktiv As Boolean

  'variables for connection and retrys....

  Public FehlerWiederholungLesen As Integer
  Public FehlerWiederholungWrite As Integer
  ''' <summary>
  ''' Per-station error state indexed by station number. Status bit 1 is set once the station is
  ''' ready, bit 2 is set on any failure and removed after a success, and bit 8, when set by the
  ''' host, makes DRANETRA_Auftrag finish jobs without network traffic. Anzahl counts failures and
  ''' wraps to 0 above 32000.
  ''' </summary>
  Public FehlerStation(256) As FehlerStationType
  ''' <summary>
  ''' Per-station connection record indexed by station number; INI lines fill Adresse, Rack,
  ''' Position, TSAP and Logo, and GoForGold creates the TcpClient and advances Status.
  ''' </summary>
  Dim SK(256) As Socket_struct
  Dim Timer1 As New System.Windows.Forms.Timer
  Dim z1 As Integer

#End Region


  ' INIT-Routine for driver

  Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
    ' Any exception ends initialisation silently, keeping whatever was parsed up to that point.
    Try
      m_KanalNR = KanalNR

      ' Bit 0 of element 19 switches tracing on; DRANETRA_Auftrag later overwrites DebugMode from
      ' element 29 on every job.
      If (iVKKInit(19) And &H1) Then DebugMode = True

      iVKKInit(9) = 0
      ' Clearing both guards lets the next job run even if an earlier job left them set.
      IsRunning = False
      BinNochDran = False

      ' Needs HostCallBack to be set already, as there is no null check here.
      If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)

      ' The INI file is looked for in the directory of the executing assembly's module.
      Dim sAss As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
      Dim lose As Integer
      Dim POSDOT As Integer
      Dim IniDatei As String
      Dim Path As String
      Dim inhalt As String
      ' "" and -1 mark values the INI does not supply; GoForGold fills them from the job later.
      ' Logo and Status are not reset here.
      For lose = 0 To 255
        SK(lose).Adresse = ""
        SK(lose).Position = -1
        SK(lose).Rack = -1
        SK(lose).TSAP = ""
      Next

      Path = IO.Path.GetDirectoryName(sAss)
      If Not Path.EndsWith(IO.Path.DirectorySeparatorChar) Then Path = Path + IO.Path.DirectorySeparatorChar
      IniDatei = Path + "S7_ISO_ON_TCP.INI"
      If IO.File.Exists(IniDatei) Then
        Using filStream As New System.IO.StreamReader(IniDatei)
        ' Seeded with a non-Nothing value so the loop starts. ReadLine returns Nothing at end of
        ' file, which the inner If skips and which ends the loop.
        inhalt = "1"
        While inhalt IsNot Nothing
          inhalt = filStream.ReadLine
          ' The per-line Try reports a bad line, such as a station number outside SK's bounds, and
          ' keeps reading the following lines.
          Try
          'Commentar abschneiden.....
          If inhalt IsNot Nothing AndAlso inhalt.Trim.Length > 0 Then
            ' Everything from // onward is discarded before the line is parsed.
            POSDOT = InStr(1, inhalt, "//")
            If POSDOT > 0 Then
              inhalt = Left(inhalt, POSDOT - 1)
            End If
            POSDOT = InStr(1, inhalt, "=")
            'hier mal drin sein group@lose
            If POSDOT > 0 Then
              ' The number left of "=" is the station index; Val yields 0 for non-numeric text, so
              ' such a line configures station 0.
              Dim group As Integer = Val(Left(inhalt, POSDOT - 1))
              inhalt = Right(inhalt, Len(inhalt) - POSDOT)
              POSDOT = InStr(1, inhalt, ":")
              ' New format "station=address:rest". For example, "3=IP:0/2" with a dotted IP gives
              ' station 3 Adresse IP, Rack 0, Position 2 and TSAP "0/2".
              If POSDOT > 0 Then
                Dim tmpstring As String = Left(inhalt, POSDOT - 1)
                Dim iPunkt As Integer
                iPunkt = InStr(1, tmpstring, ".")
                ' The text before the colon is taken as the address only if it contains a dot.
                If iPunkt > 0 Then SK(group).Adresse = tmpstring
                inhalt = Right(inhalt, Len(inhalt) - POSDOT) : POSDOT = InStr(1, inhalt, "/")
                If POSDOT > 0 Then
                  SK(group).Rack = Val(Left(inhalt, POSDOT - 1))
                  SK(group).Position = Val(Right(inhalt, Len(inhalt) - POSDOT))
                End If
                ' TSAP keeps the whole rest of the line, whatever it holds.
                SK(group).TSAP = inhalt
                'Baugruppenangabe S7-200 
                POSDOT = InStr(1, LCase(inhalt), "s7-200")
                If POSDOT > 0 Then
                  SK(group).Rack = 255
                  SK(group).Position = 255
                End If
                ' The Logo flag makes InitCPU_1 and InitCPU_2 pick their Logo variants; it is only
                ' ever set here, never cleared.
                POSDOT = InStr(1, UCase(inhalt), "SIEMENS-LOGO!")
                If POSDOT > 0 Then
                  SK(group).Logo = True
                End If
              Else 'Alte Konfig -> ohne LOSE
                'Baugruppenangabe wenn in StationsID
                inhalt = Right(inhalt, Len(inhalt) - POSDOT)
                POSDOT = InStr(1, inhalt, "/")
                If POSDOT > 0 Then
                  SK(group).Rack = Val(Left(inhalt, POSDOT - 1))
                  SK(group).Position = Val(Right(inhalt, Len(inhalt) - POSDOT))
                End If
                'Baugruppenangabe S7-200 
                POSDOT = InStr(1, LCase(inhalt), "s7-200")
                If POSDOT > 0 Then
                  SK(group).Rack = 255
                  SK(group).Position = 255
                  SK(group).TSAP = inhalt
                End If
                POSDOT = InStr(1, UCase(inhalt), "SIEMENS-LOGO!")
                If POSDOT > 0 Then
                  SK(group).Logo = True
                  SK(group).TSAP = inhalt
                End If
                'geht das Lesen los hier
                POSDOT = InStr(1, inhalt, ".")
                If POSDOT > 0 Then
                  SK(group).Adresse = inhalt
                End If
              End If
            End If
          End If
          Catch exZeile As Exception
            ' An unreadable line is reported only when a callback is set, unlike the trace at the
            ' start of this method.
            If m_DRANETRA_Status IsNot Nothing Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "INI line not read: " & exZeile.Message, 0, MyArray)
          End Try
        End While
        filStream.Close()
        End Using

      End If

      For lose = 0 To 255
        ' Stations that already have a client are closed and set back to 0, so the next job creates
        ' a new client, reconnects and repeats both inits.
        If SK(lose).Status <> 0 Then SK(lose).SK.Close() : SK(lose).Status = 0
      Next

    Catch ex As Exception
    End Try
  End Sub

  Dim gsServerName As String
  Dim gsTopicName As String
  Dim gsGlobalName As String
  ''' <summary>
  ''' The current job, written by DRANETRA_Auftrag and read by GoForGold, NotifyError and the init
  ''' builders; the re-entry guards mean only one job is in flight.
  ''' </summary>
  Dim gAuftrag As Auftrag_Structure

  ''' <summary>
  ''' Reference number written into byte 12 of each read or write request; a reply is accepted only
  ''' when its byte 12 equals it. Leseauftrag wraps it after RefNRMax to 0 and schreibauftrag wraps
  ''' it to 1.
  ''' </summary>
  Dim RefNR As Short
  Dim RefNRMax As Short = 126
  ''' <summary>
  ''' Expected reply length in bytes, set for each request before the receive loop.
  ''' </summary>
  Dim GlbAnzahl As Short
  Dim DebugMode As Boolean
  ''' <summary>
  ''' Re-entry guards: BinNochDran makes DRANETRA_Auftrag return at once while a job is in progress,
  ''' and IsRunning does the same for GoForGold.
  ''' </summary>
  Dim IsRunning As Boolean
  Dim BinNochDran As Boolean

  ''' <summary>
  ''' Copy of the job taken from the host array. Datenbereich is a DB number or one of the area
  ''' selectors 30000/30001/30002, Offset is in bytes and Anzahl is in 16-bit words.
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
  ''' Address (GR/PV/count) of a host variable registered under a reserved name, so NotifyError can
  ''' write to it later.
  ''' </summary>
  Structure ErrorPV
    Dim GR As Integer
    Dim PV As Integer
    Dim Anzahl As Integer
  End Structure

  Structure FehlerStationType

    Dim Status As Integer
    Dim Anzahl As Integer
    Dim fGR As Integer
    Dim fPV As Integer
    Dim fAnz As Integer

  End Structure

  ''' <summary>
  ''' Rack and Position of -1 mean unset and 255/255 marks the S7-200 case; Adresse must be text
  ''' that IPAddress.Parse accepts.
  ''' </summary>
  Structure Socket_struct
    Dim SK As TcpClient
    Dim Status As Short ' 0--> nicht existent   1 -->bereit zur Kommunikation  2--> connection  3 --> Init 4 --> READY
    Dim Rack As Integer
    Dim Position As Integer
    Dim Adresse As String
    Dim TSAP As String
    Dim Logo As Boolean
  End Structure
  ''' <summary>
  ''' Filled per station when the host accesses dranetra_error_status or dranetra_error_count; an
  ''' Anzahl of 0 means no variable is registered.
  ''' </summary>
  Dim PVErrorStatus(255) As ErrorPV
  Dim PVErrorCount(255) As ErrorPV

  ''' <summary>
  ''' DRANETRA_Auftrag only starts work while this is empty; GoForGold clears it on every exit,
  ''' including the exception handler, which briefly stores the exception text in it.
  ''' </summary>
  Dim Ergebnis As String

  Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag

    ' Any exception clears the guard and shows a message box, which blocks the calling thread
    ' until it is dismissed.
    Try
      ' A job arriving while another is still being handled is dropped, not queued, and gets no
      ' completion callback.
      If BinNochDran Then Exit Sub
      BinNochDran = True

      If Ergebnis = "" Then
        Dim lose As Short

        m_AuftragNR = AuftragNR

        ' Host array layout: 22 station, 13 GR, 14 PV, 15 VarTyp, 23 data area, 24 byte offset, 25
        ' word count, 1 job type (2 read, 3 write), 29 debug switch, 30 onward the data.
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)


        ' Any nonzero value turns tracing on for this job and the ones after it.
        If iVKKDat(29) Then
          DebugMode = True
        Else
          DebugMode = False
        End If

        ' Reserved names never reach the PLC. Type 2 returns the station's status word or error
        ' counter in element 30, type 3 overwrites it, and the variable is registered for
        ' NotifyError. For example, writing 8 to dranetra_error_status makes later jobs on that
        ' station complete with count 0.
        Select Case LCase(gAuftrag.GlobalName)
          Case "dranetra_error_status"
            FlagErrorStatusAktiv = True
            If gAuftrag.Auftragstyp = 2 Then MyArray(30) = FehlerStation(gAuftrag.Station).Status
            If gAuftrag.Auftragstyp = 3 Then
              If (iVKKDat(30) And &H10) Then
              End If
              FehlerStation(gAuftrag.Station).Status = iVKKDat(30)
            End If
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl
            ' The guard is cleared before the callback so the host can start the next job from
            ' inside DRANETRA_AuftragFertig.
            BinNochDran = False
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            ' Registration happens after the reply, so only error notifications that follow this
            ' access reach the variable.
            PVErrorStatus(gAuftrag.Station).GR = gAuftrag.GR
            PVErrorStatus(gAuftrag.Station).PV = gAuftrag.PV
            PVErrorStatus(gAuftrag.Station).Anzahl = gAuftrag.Anzahl
            Exit Sub
          Case "dranetra_error_count"
            FlagErrorStatusAktiv = True
            If gAuftrag.Auftragstyp = 2 Then MyArray(30) = FehlerStation(gAuftrag.Station).Anzahl
            If gAuftrag.Auftragstyp = 3 Then FehlerStation(gAuftrag.Station).Anzahl = iVKKDat(30)
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl
            BinNochDran = False
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            PVErrorCount(gAuftrag.Station).GR = gAuftrag.GR
            PVErrorCount(gAuftrag.Station).PV = gAuftrag.PV
            PVErrorCount(gAuftrag.Station).Anzahl = gAuftrag.Anzahl
            Exit Sub
          Case Else
        End Select

        ' An fAnz of 0 marks an empty slot, so only the first job with a nonzero count is recorded
        ' per station.
        If FehlerStation(gAuftrag.Station).fAnz = 0 Then
          FehlerStation(gAuftrag.Station).fGR = gAuftrag.GR
          FehlerStation(gAuftrag.Station).fPV = gAuftrag.PV
          FehlerStation(gAuftrag.Station).fAnz = gAuftrag.Anzahl
        End If

        ' Status bit 8 suspends the station: the job completes with count 0 and no network
        ' traffic.
        If FehlerStation(gAuftrag.Station).Status And 8 Then
          MyArray(13) = gAuftrag.GR
          MyArray(14) = gAuftrag.PV
          MyArray(25) = 0
          BinNochDran = False
          m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
          Exit Sub
        End If

        ' Reads copy only header elements 0..29, so data above 29 stays from earlier jobs until a
        ' reply overwrites it. Writes copy the whole host array including the values from 30 on; a
        ' host array longer than MyArray raises an exception that the handler below reports.
        Select Case gAuftrag.Auftragstyp
          Case 2 'SET
            For lose = 0 To 29
              MyArray(lose) = iVKKDat(lose)
            Next
          Case 3 'Write
            For lose = 0 To UBound(iVKKDat)
              MyArray(lose) = iVKKDat(lose)
            Next
          Case Else
        End Select

        ' Runs synchronously; the completion or error callback happens before it returns.
        GoForGold()

      End If
      BinNochDran = False
    Catch Ex As Exception
      BinNochDran = False
      MsgBox("Error in Driver-Auftrag " + vbCrLf + Ex.ToString())
    End Try

  End Sub

  Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden

    Try
      Dim Lose As Short

      ' Closes every client that has one; Status, Adresse and the other settings stay as they are.
      For Lose = 0 To 255
        If SK(Lose).Status <> 0 Then
          SK(Lose).SK.Close()
        End If
      Next

      DebugMode = False

    Catch Ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Pushes the current error counter and status word to the host variables registered as
  ''' dranetra_error_count and dranetra_error_status, reported as read results. Stations without a registered
  ''' variable (Anzahl 0) get nothing.
  ''' </summary>
  Sub NotifyError()
    ' One buffer serves both notifications, and the second overwrites elements 13, 14, 25 and 30.
    ' Element 1 carries 2, the read job type, so the host treats each one as a read result.
    Dim tmpArray(300) As Short
    Dim lStationNr As Short

    ' Acts on the station of the job in gAuftrag and reports under the current job number.
    lStationNr = gAuftrag.Station
    If PVErrorCount(lStationNr).Anzahl > 0 Then
      tmpArray(0) = 1
      tmpArray(1) = 2
      tmpArray(30) = FehlerStation(lStationNr).Anzahl
      tmpArray(13) = PVErrorCount(lStationNr).GR
      tmpArray(14) = PVErrorCount(lStationNr).PV
      tmpArray(25) = PVErrorCount(lStationNr).Anzahl
      m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, tmpArray)
    End If
    If PVErrorStatus(lStationNr).Anzahl > 0 Then
      tmpArray(0) = 1
      tmpArray(1) = 2
      tmpArray(30) = FehlerStation(lStationNr).Status
      tmpArray(13) = PVErrorStatus(lStationNr).GR
      tmpArray(14) = PVErrorStatus(lStationNr).PV
      tmpArray(25) = PVErrorStatus(lStationNr).Anzahl
      m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, tmpArray)
    End If
  End Sub

  ''' <summary>
  ''' Runs one job against gAuftrag.Station and advances that station's connection through its
  ''' states: 0 no client, 1 client created, 2 connected, 3 first init sent, 4 ready. Each state
  ''' change falls through to the next step within the same call, so a first job connects, runs both
  ''' inits and then reads or writes. Every exit clears IsRunning and Ergebnis, because DRANETRA_Auftrag
  ''' only starts new work while Ergebnis is empty.
  ''' </summary>
  Sub GoForGold()

    Static BlockBefehl As Integer
    BlockBefehl = BlockBefehl + 1
    If BlockBefehl > 10000 Then BlockBefehl = 0

    Dim tcpHost As String
    Dim tcpHostTmp As String
    Dim tcpTSAP As Short
    Dim Stream_byte() As Byte
    Dim j As Short
    Dim Lose As Integer
    Dim InitLen As Short
    Dim ms As NetworkStream
    Dim iZeit As Integer
    Dim i As Integer
    Dim iJunk As Integer
    Dim Timeout_Auftrag As Integer


    ' A second call while a job runs returns without touching IsRunning or Ergebnis.
    If IsRunning Then Exit Sub
    IsRunning = True
    ' A buffer of 10241 bytes shared by every request and reply of this call.
    ReDim Stream_byte(10240)
    ' Stelle records progress and is added to 10000 in error codes: a failed connect reports
    ' 10015, and an exception reports 10000 plus the last step reached.
    Dim Stelle As Short = 10

    Dim iStartZeit As Integer = System.Environment.TickCount

    Try

      ' A new client per station, with NoDelay so short telegrams are sent without Nagle batching.
      If SK(gAuftrag.Station).Status = 0 Then
        SK(gAuftrag.Station).SK = New TcpClient()
        SK(gAuftrag.Station).Status = 1
        SK(gAuftrag.Station).SK.NoDelay = True
      End If


      Stelle = 11
      'Connect wenn notwendig
      If SK(gAuftrag.Station).Status = 1 Then

        ' Station 0 uses ServerName as given. Other stations add their number to the part after
        ' the third dot; for example, a name ending ".10" for station 5 ends ".15". With fewer
        ' than three dots tcpHost stays unset, and a non-numeric tail throws into the outer
        ' handler.
        If gAuftrag.Station = 0 Then
          tcpHost = gAuftrag.ServerName
        Else

          Dim tcpHostBasis As String
          Dim tcpHostStation As String
          Dim tcpHostStationTmp As Short
          tcpTSAP = InStr(1, gAuftrag.ServerName, ".", CompareMethod.Binary)
          If tcpTSAP > 0 Then
            tcpTSAP = InStr(tcpTSAP + 1, gAuftrag.ServerName, ".", CompareMethod.Binary)
            If tcpTSAP > 0 Then
              tcpTSAP = InStr(tcpTSAP + 1, gAuftrag.ServerName, ".", CompareMethod.Binary)
              If tcpTSAP > 0 Then
                tcpHostBasis = Left(gAuftrag.ServerName, tcpTSAP) : tcpHostStation = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - tcpTSAP)
                tcpHostStationTmp = tcpHostStation
                tcpHostTmp = CStr(tcpHostStationTmp + gAuftrag.Station)
                tcpHost = tcpHostBasis & tcpHostTmp
              End If
            End If
          End If
        End If

        Stelle = 12
        ' An address from the INI wins; the derived host only fills an empty Adresse.
        If SK(gAuftrag.Station).Adresse = "" Then SK(gAuftrag.Station).Adresse = tcpHost
        'bei LOGO etc.... abfragen...
        tcpHostTmp = Trim(gAuftrag.TopicName)

        ' The topic markers are matched case-sensitively here, unlike in the INI; "S7-200" forces
        ' 255/255 only when an address is known.
        tcpTSAP = InStr(1, tcpHostTmp, "S7-200", CompareMethod.Binary)
        If tcpTSAP > 0 Then
          If SK(gAuftrag.Station).Adresse = "" Then
          Else
            SK(gAuftrag.Station).Rack = 255
            SK(gAuftrag.Station).Position = 255
          End If

        Else
          tcpTSAP = InStr(1, tcpHostTmp, "SIEMENS-LOGO!", CompareMethod.Binary)
          If tcpTSAP > 0 Then
            ' Logo defaults of rack 1 and position 9 apply only when the INI gave no TSAP text and
            ' an address is known.
            If SK(gAuftrag.Station).TSAP.Trim.Length = 0 Then
              If SK(gAuftrag.Station).Adresse = "" Then
              Else
                SK(gAuftrag.Station).Logo = True
                SK(gAuftrag.Station).Rack = 1
                SK(gAuftrag.Station).Position = 9
              End If
            End If
          Else
            Dim tcpRack As Byte
            Dim tcpPosition As Byte
            ' Otherwise the topic is read as "rack/position", and those values fill only fields
            ' the INI left at -1; CByte throws for values outside 0..255.
            tcpTSAP = InStr(tcpHostTmp, "/", CompareMethod.Binary)
            If tcpTSAP > 0 Then
              tcpRack = CByte(Val((Trim(Left(tcpHostTmp, tcpTSAP - 1)))))
              tcpPosition = CByte(Val((Trim(Right(tcpHostTmp, Len(tcpHostTmp) - tcpTSAP)))))

              If SK(gAuftrag.Station).Position < 0 Then SK(gAuftrag.Station).Position = tcpPosition
              If SK(gAuftrag.Station).Rack < 0 Then SK(gAuftrag.Station).Rack = tcpRack
            End If

            ' When neither the INI nor the topic gave values, tcpRack and tcpPosition are still 0,
            ' so the defaults Rack 2 and Position 3 apply.
            If SK(gAuftrag.Station).Position = -1 Or SK(gAuftrag.Station).Rack = -1 Then
              'PG
              If (tcpRack = 0) And (tcpPosition = 0) Then
                SK(gAuftrag.Station).Position = 3
                SK(gAuftrag.Station).Rack = 2
              Else
                SK(gAuftrag.Station).Position = tcpPosition
                SK(gAuftrag.Station).Rack = tcpRack
              End If
            End If
          End If
        End If

        'settings...
        Stelle = 13
        Try
          ' Fixed port 102. Parse throws on an empty or malformed Adresse, and that lands in the
          ' Catch below just like a refused connection.
          SK(gAuftrag.Station).SK.Connect(IPAddress.Parse(SK(gAuftrag.Station).Adresse), 102)
          'aufbau erfolgreich
          SK(gAuftrag.Station).Status = 2
          Stelle = 14
          If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & SK(gAuftrag.Station).Adresse & " TSAP=" & SK(gAuftrag.Station).Rack.ToString & "/" & SK(gAuftrag.Station).Position.ToString, 0, MyArray)
        Catch ex As Exception
          Stelle = 15
          ' Status 1 keeps the client, so the next job retries the connect. The job gets no
          ' completion callback; registered error variables are updated through NotifyError
          ' instead.
          SK(gAuftrag.Station).Status = 1
          IsRunning = False
          Ergebnis = ""
          FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
          FehlerStation(gAuftrag.Station).Anzahl += 1
          If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
          m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & tcpHost, CShort(10000 + Stelle), MyArray)
          NotifyError()
          Exit Sub
        End Try

      End If

      Stelle = 16
      'Init ausfuehren
      If SK(gAuftrag.Station).Status = 2 Then
        Dim xJunk As Integer
        If DebugMode And SK(gAuftrag.Station).Logo Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init to SIEMENS LOGO!  " & SK(gAuftrag.Station).Adresse, 0, MyArray)
        ' First init: 22 bytes from InitCPU_1 built from the station's rack and position.
        InitLen = InitCPU_1(SK(gAuftrag.Station).Rack, SK(gAuftrag.Station).Position, Stream_byte)
        ms = SK(gAuftrag.Station).SK.GetStream
        Stelle = 17
        ms.Write(Stream_byte, 0, InitLen)
        ' After a fixed 250 ms wait any reply is read and discarded without checking its content;
        ' Status advances regardless.
        Sleep(250)
        If ms.DataAvailable Then xJunk = ms.Read(Stream_byte, xJunk, Stream_byte.Length)

        SK(gAuftrag.Station).Status = 3
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init-1 to " & SK(gAuftrag.Station).Adresse, 0, MyArray)

      End If

      If SK(gAuftrag.Station).Status = 3 Then
        Dim xJunk2 As Integer
        ' Second init: 25 bytes, with a 500 ms wait and a reply that is likewise discarded
        ' unchecked.
        InitLen = InitCPU_2(Stream_byte)
        ms = SK(gAuftrag.Station).SK.GetStream
        Stelle = 18
        ms.Write(Stream_byte, 0, InitLen)
        Sleep(500)

        If ms.DataAvailable Then xJunk2 = ms.Read(Stream_byte, xJunk2, Stream_byte.Length)

        SK(gAuftrag.Station).Status = 4
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init-2 to " & SK(gAuftrag.Station).Adresse, 0, MyArray)

      End If

      Stelle = 19
      If SK(gAuftrag.Station).Status = 4 Then
        ' Bit 1 marks the station as having reached the ready state.
        FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 1
        Stelle = 20
        Try
          ' If this fails, ms keeps the stream from the init steps, or stays Nothing when the
          ' station was already ready, and the next Write then throws into the outer handler.
          ms = SK(gAuftrag.Station).SK.GetStream
        Catch ex As Exception
        End Try

        If DebugMode Then
          If gAuftrag.Auftragstyp = 2 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") at DB" & gAuftrag.Datenbereich.ToString & ":" & gAuftrag.Offset.ToString & " anz=" & gAuftrag.Anzahl.ToString, 0, MyArray)
          End If
          If gAuftrag.Auftragstyp = 3 Then
            If gAuftrag.Anzahl = 1 Then
              m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") at DB" & gAuftrag.Datenbereich.ToString & ":" & gAuftrag.Offset.ToString & " Value=" & MyArray(30).ToString, 0, MyArray)
            Else
              m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") at DB" & gAuftrag.Datenbereich.ToString & ":" & gAuftrag.Offset.ToString & " anz=" & gAuftrag.Anzahl.ToString, 0, MyArray)
            End If
          End If
        End If

        ' Jobs above 110 words are split. For Anzahl 250: two chunks of 110 words at byte offsets
        ' Offset and Offset+220 into MyArray from 30 and 140, then the remaining 30 words at
        ' Offset+440 into MyArray from 250.
        Dim maxAuftragsAnzahl As Integer = 110
        If gAuftrag.Anzahl > maxAuftragsAnzahl Then
          'zu grosser Anzahl....
          Stelle = 21
          Dim Auftragvorhanden As Boolean
          Dim FehlerWahr As Boolean
          Dim xFInde As Integer
          Dim lAnzahlPLC As Integer
          Dim lAnzahlRest As Integer
          Dim tmpError As String
          Dim Anzahl As Integer
          Dim alOffset As Integer
          Dim alGr As Integer
          xFInde = 0

          ' Integer division gives the number of full chunks; the remainder goes into a last,
          ' shorter request.
          lAnzahlPLC = gAuftrag.Anzahl \ maxAuftragsAnzahl
          lAnzahlRest = gAuftrag.Anzahl - (lAnzahlPLC * maxAuftragsAnzahl)
          tmpError = String.Empty
          'Schleife bis 0
          For xFInde = 1 To lAnzahlPLC
            Sleep(10)

            ms = SK(gAuftrag.Station).SK.GetStream
            Stelle = 23

            alOffset = gAuftrag.Offset + ((xFInde - 1) * maxAuftragsAnzahl) * 2
            alGr = ((xFInde - 1) * maxAuftragsAnzahl)
            Anzahl = maxAuftragsAnzahl
            Auftragvorhanden = False

            Select Case gAuftrag.Auftragstyp
              Case 2 'SET
                ' A read expects 2*Anzahl+25 reply bytes, within 800 ms per chunk.
                InitLen = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, alOffset, Anzahl, Stream_byte)
                GlbAnzahl = (Anzahl * 2) + 25
                Timeout_Auftrag = 800
                Stelle = 24
              Case 3 'Write
                InitLen = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, alOffset, Anzahl, Stream_byte)
                ' Each word goes high byte first: high at 35+2(j-1), low at 36+2(j-1), right after
                ' the 35-byte header; for example, 0x1234 is sent as 0x12 then 0x34. Values come
                ' from MyArray starting at 30 plus alGr.
                For j = 1 To Anzahl
                  I2B(MyArray(29 + j + alGr), Stream_byte(36 + ((j - 1) * 2)), Stream_byte(35 + ((j - 1) * 2)))
                Next
                ' Total length is the 35-byte header plus 2 per word; a write reply is expected to
                ' be 22 bytes, within 400 ms.
                InitLen = InitLen + (2 * Anzahl)
                GlbAnzahl = 22
                Timeout_Auftrag = 400
                Stelle = 25
              Case Else
            End Select

            Stelle = 26
            ms.Write(Stream_byte, 0, InitLen)
            ' Clears the first 1025 bytes so stale bytes cannot pass the checks on bytes 12 and
            ' 21.
            For Lose = 0 To 1024
              Stream_byte(Lose) = 0
            Next

            iJunk = 0
            iStartZeit = System.Environment.TickCount : iZeit = System.Environment.TickCount : i = 0
            Stelle = 27
            Dim binAuftragRunning As Boolean = False
            ' Ends on timeout, on the expected length, or as soon as 22 bytes have arrived with
            ' byte 21 not 255, which the code treats as the PLC's error code; it polls every
            ' millisecond.
            While Not binAuftragRunning
              If iZeit > iStartZeit + Timeout_Auftrag Then binAuftragRunning = True
              If i >= GlbAnzahl Then binAuftragRunning = True
              If i >= 22 Then
                Dim ErrNr As Byte = Stream_byte(21)
                If ErrNr <> 255 Then
                  'keine Angabe....
                  binAuftragRunning = True
                End If
              End If
              iZeit = System.Environment.TickCount
              If ms.DataAvailable Then
                iJunk = ms.Read(Stream_byte, i, Stream_byte.Length - i)
                i = i + iJunk
              Else
                Sleep(1)
              End If
            End While
            Stelle = 28
            Timeout_Auftrag = iZeit - iStartZeit
            Stelle = 2

            If i > 0 Then
              If i >= 22 Then
                Dim ErrNr As Byte = Stream_byte(21)
                ' Codes 5 and 10 get specific texts and every code is reported as 10000 plus the
                ' code. The whole job then ends with count -1 and a completion, and later chunks
                ' are not sent.
                If ErrNr <> 255 Then
                  'fehler-status....
                  Select Case ErrNr
                    Case 5
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M, DB" & (gAuftrag.Datenbereich).ToString & " not long enough : " & (gAuftrag.Offset + (gAuftrag.Anzahl * 2)).ToString(), CShort(10000 + ErrNr), MyArray)
                    Case 10
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M, DB" & (gAuftrag.Datenbereich).ToString & " not in PLC", CShort(10000 + ErrNr), MyArray)
                    Case Else
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M =" & Hex(ErrNr), CShort(10000 + ErrNr), MyArray)
                  End Select
                  MyArray(25) = -1
                  MyArray(13) = gAuftrag.GR
                  MyArray(14) = gAuftrag.PV
                  Auftragvorhanden = True
                  IsRunning = False
                  Ergebnis = ""
                  m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                  Exit Sub
                End If
              End If
              ' A reply counts only if byte 12 echoes this request's RefNR; otherwise the chunk is
              ' marked failed.
              If CInt(Stream_byte(12)) = RefNR Then
                'Richtige Antwort
                Select Case gAuftrag.Auftragstyp
                  Case 2 'SET
                    Dim Roll As Short = 0
                    ' Data words start at byte 25, high byte first, and are decoded by B2I; Roll
                    ' stops at the chunk size even if more bytes arrived.
                    For j = 25 To (i - 1) Step 2
                      If Roll >= Anzahl Then Exit For
                      MyArray(30 + Roll + alGr) = B2I(Stream_byte(j), Stream_byte(j + 1))
                      Roll = Roll + 1
                    Next
                    Stelle = 31
                    Auftragvorhanden = True
                  Case 3
                    Auftragvorhanden = True
                  Case Else
                End Select

              End If
            End If

            ' FehlerWahr is sticky: after one failed chunk every later chunk also counts as
            ' failed, though the later chunks are still sent.
            If Auftragvorhanden And Not FehlerWahr Then
              FehlerWahr = False
              Stelle = 35
            Else
              FehlerWahr = True
              Stelle = 36
            End If
          Next
          'Rest
          If lAnzahlRest > 0 Then
            ' The remaining words start right after the full chunks; this request gets longer
            ' timeouts, 2000 plus the expected length in ms for reads and 1000 ms for writes.
            alOffset = gAuftrag.Offset + ((lAnzahlPLC) * maxAuftragsAnzahl) * 2
            alGr = ((lAnzahlPLC) * maxAuftragsAnzahl)
            Select Case gAuftrag.Auftragstyp
              Case 2 'SET
                InitLen = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, alOffset, lAnzahlRest, Stream_byte)
                GlbAnzahl = (lAnzahlRest * 2) + 25
                Timeout_Auftrag = 2000 + GlbAnzahl
                Stelle = 24
              Case 3 'Write
                InitLen = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, alOffset, lAnzahlRest, Stream_byte)
                For j = 1 To lAnzahlRest
                  I2B(MyArray(29 + j + alGr), Stream_byte(36 + ((j - 1) * 2)), Stream_byte(35 + ((j - 1) * 2)))
                Next
                InitLen = InitLen + (2 * lAnzahlRest)
                GlbAnzahl = 22
                Timeout_Auftrag = 1000
                Stelle = 25
              Case Else
            End Select

            ms.Write(Stream_byte, 0, InitLen)
            For Lose = 0 To 1024
              Stream_byte(Lose) = 0
            Next

            iJunk = 0
            iStartZeit = System.Environment.TickCount : iZeit = System.Environment.TickCount : i = 0
            Stelle = 27
            Dim binAuftragRunning As Boolean = False
            While Not binAuftragRunning
              If iZeit > iStartZeit + Timeout_Auftrag Then binAuftragRunning = True
              If i >= GlbAnzahl Then binAuftragRunning = True
              If i >= 22 Then
                Dim ErrNr As Byte = Stream_byte(21)
                If ErrNr <> 255 Then
                  'keine Angabe....
                  binAuftragRunning = True
                End If
              End If
              iZeit = System.Environment.TickCount
              If ms.DataAvailable Then
                iJunk = ms.Read(Stream_byte, i, Stream_byte.Length - i)
                i = i + iJunk
              Else
                Sleep(1)
              End If
            End While
            Stelle = 28
            Timeout_Auftrag = iZeit - iStartZeit
            Stelle = 2

            ' Same error-byte and RefNR checks as for the full chunks.
            If i > 0 Then
              If i >= 22 Then
                Dim ErrNr As Byte = Stream_byte(21)
                If ErrNr <> 255 Then
                  'fehler-status....
                  Select Case ErrNr
                    Case 5
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M, DB" & (gAuftrag.Datenbereich).ToString & " not long enough : " & (gAuftrag.Offset + (gAuftrag.Anzahl * 2)).ToString(), CShort(10000 + ErrNr), MyArray)
                    Case 10
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M, DB" & (gAuftrag.Datenbereich).ToString & " not in PLC", CShort(10000 + ErrNr), MyArray)
                    Case Else
                      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR M =" & Hex(ErrNr), CShort(10000 + ErrNr), MyArray)
                  End Select
                  MyArray(25) = -1
                  MyArray(13) = gAuftrag.GR
                  MyArray(14) = gAuftrag.PV
                  Auftragvorhanden = True
                  IsRunning = False
                  Ergebnis = ""
                  m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                  Exit Sub
                End If
              End If
              If CInt(Stream_byte(12)) = RefNR Then
                'Richtige Antwort
                Select Case gAuftrag.Auftragstyp
                  Case 2 'SET
                    Dim Roll As Short = 0
                    For j = 25 To (i - 1) Step 2
                      If Roll >= lAnzahlRest Then Exit For
                      MyArray(30 + Roll + alGr) = B2I(Stream_byte(j), Stream_byte(j + 1))
                      Roll = Roll + 1
                    Next
                    Stelle = 31
                    Auftragvorhanden = True
                  Case 3
                    Auftragvorhanden = True
                  Case Else
                End Select

              End If
            End If

            If Auftragvorhanden And Not FehlerWahr Then
              FehlerWahr = False
              Stelle = 35
            Else
              FehlerWahr = True
              Stelle = 36
            End If
          End If
          ' The result reports the total count. Success clears bit 2 and sends a completion. Any
          ' failed chunk instead sets bit 2, counts the error, reports an empty text with code
          ' 10040 and sends no completion.
          MyArray(13) = gAuftrag.GR
          MyArray(14) = gAuftrag.PV
          MyArray(25) = gAuftrag.Anzahl
          IsRunning = False
          Ergebnis = ""
          Stelle = 39
          If Not FehlerWahr Then
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Auftrag fertig", 0, MyArray)
            If FehlerStation(gAuftrag.Station).Status And 2 Then FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status - 2
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
          Else
            Stelle = 40
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl += 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpError, CShort(10000 + Stelle), MyArray)
            NotifyError()
          End If
          Exit Sub

        End If
        ' Single-request path for jobs of at most 110 words.
        Dim nopg_com As Boolean = False
        Dim noPutGetKommunication As Boolean = False

        Select Case gAuftrag.Auftragstyp
          Case 2 'SET
            Stelle = 41
            InitLen = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Stream_byte)
            GlbAnzahl = (gAuftrag.Anzahl * 2) + 25
          Case 3 'Write
            Stelle = 42
            InitLen = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Stream_byte)
            ' Same byte order as in the chunked writes, with the values taken from MyArray(30)
            ' onward.
            For j = 1 To gAuftrag.Anzahl
              I2B(MyArray(29 + j), Stream_byte(36 + ((j - 1) * 2)), Stream_byte(35 + ((j - 1) * 2)))
            Next
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ">W (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") at DB" & gAuftrag.Datenbereich.ToString & ":" & gAuftrag.Offset.ToString & " anz=" & gAuftrag.Anzahl.ToString & " " & MyArray(30).ToString, 0, MyArray)
            InitLen = InitLen + (2 * gAuftrag.Anzahl)
            GlbAnzahl = 22
          Case Else
        End Select
        Stelle = 43
        iStartZeit = System.Environment.TickCount
        ' Drains leftover bytes first so a late reply to an earlier request is not taken as this
        ' one's.
        If ms.DataAvailable Then
          Dim iJunkBuffer As Byte() = New Byte(1024) {}
          iJunk = ms.Read(iJunkBuffer, 0, iJunkBuffer.Length)
        End If
        ms.Write(Stream_byte, 0, InitLen)
        If DebugMode And gAuftrag.Auftragstyp = 3 Then
          Dim myhex As String
          myhex = ""
          For Lose = 0 To InitLen
            myhex = myhex + Stream_byte(Lose).ToString + ";"
          Next
          m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "->Data =" & myhex, 0, MyArray)
        End If

        Stelle = 44
        ' Cleared so the checks on bytes 3, 8, 12, 17, 18 and 21 see only this reply.
        Array.Clear(Stream_byte, 0, Stream_byte.Length)

        Dim resulterror As String = String.Empty
        If gAuftrag.Auftragstyp = 3 Then Timeout_Auftrag = 4 Else Timeout_Auftrag = 2
        Stelle = 45
        Dim iJunk2 As Short = 0
        ' The timeout counts changes of the wall-clock second. After the fifth change, about 4 to
        ' 5 seconds, the loop gives up, sets bit 2, counts the error and calls NotifyError.
        iStartZeit = System.Environment.TickCount : Dim iSec As Integer = Second(Now) : Dim iTimeCount As Integer = 0 : i = 0
        Do Until nopg_com
          If Second(Now) <> iSec Then
            iTimeCount = iTimeCount + 1 : iSec = Second(Now)
            If iTimeCount > 4 Then
              iZeit = System.Environment.TickCount
              Timeout_Auftrag = iZeit - iStartZeit
              If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "timeout->" & gAuftrag.GlobalName & " " & i.ToString, -2, MyArray)
              FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
              FehlerStation(gAuftrag.Station).Anzahl += 1
              If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
              NotifyError()
              nopg_com = True
            End If
          End If
          ' The loop ends once the expected length has arrived; it has no early exit on the error
          ' byte, so a reply shorter than expected waits for the timeout.
          If i >= GlbAnzahl Then nopg_com = True
          If i >= 22 Then
          End If
          ' This reply pattern is treated as refused PUT/GET access and ends the loop at once.
          If (i >= 19) AndAlso (Stream_byte(3) = 19) AndAlso (Stream_byte(8) = 2) AndAlso (Stream_byte(17) = 129 And Stream_byte(18) = 4) Then
            nopg_com = True
            noPutGetKommunication = True
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "NoPutGetKommunication = True ->" & gAuftrag.GlobalName & " " & i.ToString, -2, MyArray)
          End If
          If ms.DataAvailable Then
            iJunk2 = ms.Read(Stream_byte, i, Stream_byte.Length - i)
            i = i + iJunk2
          Else
            ' The static counter persists across calls; the loop sleeps 1 ms only after 21 empty
            ' polls, so it mostly spins.
            Static offsecCounter As Integer = 0
            offsecCounter = offsecCounter + 1
            If offsecCounter > 20 Then offsecCounter = 0 : Sleep(1)
          End If
        Loop
        Stelle = 46
        ' Only the stream reference is dropped; the client stays connected for the next job.
        ms = Nothing
        If (i > 0) Then
          ' Refused access is reported as a failed job with count -1 and a completion, without
          ' touching the error bit or the counter.
          If (noPutGetKommunication) Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR , PUT/GET access not activated in S71200/1500, Check TiaPortal to fix", 10000, MyArray)
            MyArray(25) = -1
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            IsRunning = False
            Ergebnis = ""
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Exit Sub
          End If
          ' Same PLC error-code handling as in the chunked path, but errors are not counted here.
          If i >= 22 Then
            Dim ErrNr As Byte = Stream_byte(21)
            If ErrNr <> 255 Then
              'fehler-status....
              Select Case ErrNr
                Case 5
                  m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR , DB" & (gAuftrag.Datenbereich).ToString & " not long enough : " & (gAuftrag.Offset + (gAuftrag.Anzahl * 2)).ToString(), CShort(10000 + ErrNr), MyArray)
                Case 10
                  m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR , DB" & (gAuftrag.Datenbereich).ToString & " not in PLC", CShort(10000 + ErrNr), MyArray)
                Case Else
                  m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PLC-ERR =" & Hex(ErrNr), CShort(10000 + ErrNr), MyArray)
              End Select
              MyArray(25) = -1
              MyArray(13) = gAuftrag.GR
              MyArray(14) = gAuftrag.PV
              IsRunning = False
              Ergebnis = ""
              m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
              Exit Sub
            End If
          End If
          Stelle = 47
          ' A reply shorter than expected is hex-dumped into resulterror, which is shown only in
          ' debug mode; the reply is still used if RefNR matches.
          If i >= GlbAnzahl Then
            resulterror = ""
          Else
            resulterror = "Unknown Data arrived <- "
            For j = 0 To i - 1
              resulterror = resulterror + Hex(Stream_byte(j)) + ";"
            Next
          End If

          If (DebugMode) Then
            If (resulterror.Length > 0) Then
              m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, resulterror, -2, MyArray)
            End If
          End If

          ' On a matching reply, reads copy the words from byte 25 into MyArray from 30 on; both
          ' job types clear bit 2 and send a completion.
          If CInt(Stream_byte(12)) = RefNR Then
            'Richtige Antwort
            If gAuftrag.Auftragstyp = 2 Then
              MyArray(25) = gAuftrag.Anzahl
              MyArray(13) = gAuftrag.GR
              MyArray(14) = gAuftrag.PV
              IsRunning = False
              Ergebnis = ""
              Dim Roll As Short = 0
              For j = 25 To (i - 1) Step 2
                If Roll >= gAuftrag.Anzahl Then Exit For
                MyArray(30 + Roll) = B2I(Stream_byte(j), Stream_byte(j + 1))
                Roll = Roll + 1
              Next
              If DebugMode Then
                iZeit = System.Environment.TickCount
                Timeout_Auftrag = iZeit - iStartZeit
                resulterror = ""
                For j = 0 To (i - 1)
                  resulterror = resulterror + Hex(Stream_byte(j)) + ";"
                Next
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " OK in " & Timeout_Auftrag.ToString & "ms for " & i.ToString & " bytes : " & resulterror, 0, MyArray)
              End If
              'Auftrag OK
              If (FehlerStation(gAuftrag.Station).Status And 2) Then FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status - 2
              m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
              Exit Sub
            Else
              MyArray(13) = gAuftrag.GR
              MyArray(14) = gAuftrag.PV
              MyArray(25) = gAuftrag.Anzahl
              IsRunning = False
              Ergebnis = ""
              ' Auftrag OK
              If (FehlerStation(gAuftrag.Station).Status And 2) Then FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status - 2
              m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
              If gAuftrag.Auftragstyp = 3 Then
                If DebugMode Then
                  Dim myhex As String
                  myhex = ""
                  For Lose = 0 To i
                    myhex = myhex + Hex(Stream_byte(Lose)) + ";"
                  Next
                  m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "<-Data =" & myhex, 0, MyArray)
                End If
              End If
              Exit Sub
            End If
          Else
            ' A RefNR mismatch sets bit 2, counts the error and reports code 10048, with no
            ' completion and no NotifyError.
            IsRunning = False
            Ergebnis = ""
            Stelle = 48
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl += 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, resulterror, CShort(10000 + Stelle), MyArray)
          End If
          Exit Sub
        Else
          ' No bytes at all: a read reports 10049 and calls NotifyError without a completion,
          ' while a write completes with count -1 and calls NotifyError.
          If gAuftrag.Auftragstyp = 2 Then
            'kein Device Antwort..
            IsRunning = False
            Ergebnis = ""
            Stelle = 49
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl += 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
            resulterror = "no response from[" & (gAuftrag.Station).ToString & "] "
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, resulterror, CShort(10000 + Stelle), MyArray)
            NotifyError()
            Exit Sub
          ElseIf gAuftrag.Auftragstyp = 3 Then
            Stelle = 50
            MyArray(25) = -1
            IsRunning = False
            Ergebnis = ""
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl += 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            NotifyError()
            Exit Sub
          End If
        End If
      End If
      ' Reached only when no branch above exited, such as for a job type other than 2 or 3; the
      ' lines after the Try then set Status back to 1, so the next job runs the connect step
      ' again.
      IsRunning = False

    Catch ex As Exception
      ' Closing the client and setting Status 0 makes the next job create a new client and repeat
      ' both inits; the error code is 10000 plus the last Stelle.
      Ergebnis = ex.ToString()
      IsRunning = False
      Ergebnis = ""
      FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
      FehlerStation(gAuftrag.Station).Anzahl += 1
      If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
      m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "generell error [LAN??] " & ex.ToString(), CShort(10000 + Stelle), MyArray)
      If SK(gAuftrag.Station).SK IsNot Nothing Then SK(gAuftrag.Station).SK.Close()
      SK(gAuftrag.Station).Status = 0
      NotifyError()
      Exit Sub
    End Try

    IsRunning = False
    Ergebnis = ""
    SK(gAuftrag.Station).Status = 1

  End Sub

  ''' <summary>
  ''' Byte1 is the high byte and Byte2 the low byte; BitConverter reads little-endian on the usual
  ''' platforms. For example, (0x12, 0x34) gives 4660 and (0xFF, 0xFE) gives -2.
  ''' </summary>
  Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
    Dim BW(2) As Byte
    Dim resultat As Short
    BW(0) = Byte2
    BW(1) = Byte1
    resultat = BitConverter.ToInt16(BW, 0)
    Return resultat
  End Function

  ''' <summary>
  ''' bWert1 receives the low byte and bWert2 the high byte on little-endian platforms, so callers
  ''' pass the earlier buffer position as bWert2; the array returned by GetBytes replaces Byte_Wert.
  ''' </summary>
  Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

    Dim Byte_Wert(2) As Byte

    Byte_Wert = BitConverter.GetBytes(iWert)
    bWert1 = Byte_Wert(0)
    bWert2 = Byte_Wert(1)

  End Sub

  ''' <summary>
  ''' Builds a 31-byte read request in Daten and returns its length, 31, which also sits in byte 3;
  ''' every call advances RefNR, giving values from 0 to 126.
  ''' </summary>
  Function Leseauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Short, ByVal anzahl As Short, ByRef Daten() As Byte) As Short

    Dim BA0 As Byte
    Dim BA1 As Byte

    Dim BA2 As Byte
    Dim BA3 As Byte
    Dim BA4 As Byte
    Dim BA5 As Byte
    Dim hexString As String
    Dim Offset1 As Byte
    Dim Offset2 As Byte
    Dim Offset3 As Byte
    Dim TypAuftrag As Byte
    RefNR = RefNR + 1
    If RefNR > RefNRMax Then
      RefNR = 0
    End If

    ' 30000, 30001 and 30002 select non-DB areas with type bytes 131, 129 and 130 and DB number 0;
    ' any other value is a DB number with type 132.
    Select Case DBNR
      Case 30000 ' Merker
        TypAuftrag = 131
        DBNR = 0
      Case 30001 'Eingang
        TypAuftrag = 129
        DBNR = 0
      Case 30002 'Ausgang
        TypAuftrag = 130
        DBNR = 0
      Case Else  'Daten
        TypAuftrag = 132
    End Select


    ' The DB number is split into high and low bytes, sent high first at bytes 25-26; for example,
    ' DB 300 (0x012C) gives 1 and 44.
    BA2 = Val("&H" & Right("0000" & Hex(DBNR), 2))
    BA3 = Val("&H" & Left(Right("0000" & Hex(DBNR), 4), 2))
    ' The byte offset times 8 is written as three bytes, high first, at bytes 28-30. For example,
    ' Offset 10 gives 80, sent as 0,0,80, and Offset 2000 gives 16000 (0x003E80), sent as
    ' 0,62,128.
    Dim LOffset As Long = Offset
    LOffset = LOffset * 8
    hexString = Hex(LOffset)
    If Len(hexString) < 6 Then hexString = New String("0", 6 - Len(hexString)) + hexString

    Offset1 = Val("&H" & Left(hexString, 2))
    Offset2 = Val("&H" & Mid(hexString, 3, 2))
    Offset3 = Val("&H" & Right(hexString, 2))


    ' The word count goes high byte first into bytes 23-24.
    BA0 = Val("&H" & Right("0000" & Hex(anzahl), 2))
    BA1 = Val("&H" & Left(Right("0000" & Hex(anzahl), 4), 2))


    ' The constant 14 is split the same way into bytes 13-14, giving 0 and 14.
    BA4 = Val("&H" & Right("0000" & Hex(14), 2))
    BA5 = Val("&H" & Left(Right("0000" & Hex(14), 4), 2))

    Daten(0) = 3
    Daten(1) = 0
    Daten(2) = 0
    Daten(3) = 31
    Daten(4) = 2
    Daten(5) = 240
    Daten(6) = 128
    Daten(7) = 50
    Daten(8) = 1
    Daten(9) = 0
    Daten(10) = 0
    Daten(11) = 0
    Daten(12) = RefNR
    Daten(13) = BA5
    Daten(14) = BA4
    Daten(15) = 0
    Daten(16) = 0
    Daten(17) = 4
    Daten(18) = 1
    Daten(19) = 18
    Daten(20) = 10
    Daten(21) = 16
    Daten(22) = 4

    Daten(23) = BA1
    Daten(24) = BA0
    Daten(25) = BA3
    Daten(26) = BA2
    Daten(27) = TypAuftrag
    'Offset
    Daten(28) = Offset1
    Daten(29) = Offset2
    Daten(30) = Offset3
    Leseauftrag = 31
    Exit Function

  End Function

  ''' <summary>
  ''' Builds the 35-byte write header. Daten is passed ByVal, but as an array it still refers to the
  ''' caller's buffer, so the bytes reach it; the caller appends the data from byte 35 and adds 2
  ''' per word to the length.
  ''' </summary>
  Function schreibauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Short, ByVal anzahl As Short, ByVal Daten() As Byte) As Short

    Dim BA2 As Byte
    Dim BA3 As Byte
    Dim BA4 As Byte
    Dim BA5 As Byte
    Dim lBA6 As Integer
    Dim hexString As String
    Dim Offset1 As Byte
    Dim Offset2 As Byte
    Dim Offset3 As Byte
    Dim iLangebewert As Integer
    Dim ibewert As Integer
    Dim ilangelaenge As Integer
    Dim iLaenge As Integer
    Dim TypAuftrag As Byte

    RefNR = RefNR + 1
    If RefNR > RefNRMax Then
      RefNR = 1
    End If

    Select Case DBNR
      Case 30000 ' Merker
        TypAuftrag = 131
        DBNR = 0
      Case 30001 'Eingang
        TypAuftrag = 129
        DBNR = 0
      Case 30002 'Ausgang
        TypAuftrag = 130
        DBNR = 0
      Case Else  'Daten
        TypAuftrag = 132
    End Select

    BA2 = Val("&H" & Right("0000" & Hex(DBNR), 2))
    BA3 = Val("&H" & Left(Right("0000" & Hex(DBNR), 4), 2))
    Dim LOffset As Long = Offset
    LOffset = LOffset * 8
    hexString = Hex(LOffset)
    If Len(hexString) < 6 Then hexString = New String("0", 6 - Len(hexString)) + hexString

    Offset1 = Val("&H" & Left(hexString, 2))
    Offset2 = Val("&H" & Mid(hexString, 3, 2))
    Offset3 = Val("&H" & Right(hexString, 2))

    ' The total length, 35 plus 2 per word, goes high byte first into bytes 2-3; for example, 3
    ' words give 41, sent as 0,41, and 110 words give 255.
    iLaenge = 35 + (anzahl * 2)

    lBA6 = Val("&H" & Right("0000" & Hex(iLaenge), 2))
    BA4 = Val("&H" & Left(Right("0000" & Hex(iLaenge), 4), 2))


    Daten(0) = 3
    Daten(1) = 0
    Daten(2) = BA4
    Daten(3) = lBA6
    Daten(4) = 2
    Daten(5) = 240
    Daten(6) = 128
    Daten(7) = 50
    Daten(8) = 1
    Daten(9) = 0
    Daten(10) = 0
    Daten(11) = 0
    Daten(12) = RefNR
    Daten(13) = 0
    Daten(14) = 14

    Dim ibewert2 As Integer
    Dim ilangelaenge2 As Integer
    ' 4 plus 2 per word, written at bytes 15-16; for example, 3 words give 10.
    ibewert2 = 4 + (anzahl * 2)
    ilangelaenge2 = Val("&H" & Right("0000" & Hex(ibewert2), 2))
    BA5 = Val("&H" & Left(Right("0000" & Hex(ibewert2), 4), 2))

    Daten(15) = BA5
    Daten(16) = ilangelaenge2

    Daten(17) = 5
    Daten(18) = 1
    Daten(19) = 18
    Daten(20) = 10
    Daten(21) = 16
    Daten(22) = 2


    ' The data byte count, 2 per word, goes into bytes 23-24, whereas the read request puts the
    ' word count there; for example, 3 words give 6.
    iLangebewert = anzahl * 2

    ibewert = Val("&H" & Right("0000" & Hex(iLangebewert), 2))
    ilangelaenge = Val("&H" & Left(Right("0000" & Hex(iLangebewert), 4), 2))

    Daten(23) = ilangelaenge
    Daten(24) = ibewert

    Daten(25) = BA3
    Daten(26) = BA2
    Daten(27) = TypAuftrag
    'Offset
    Daten(28) = Offset1
    Daten(29) = Offset2
    Daten(30) = Offset3
    'Typ anhaengen....
    Daten(31) = 0
    Daten(32) = 4
    'Anzahl Bits anhaengen
    ibewert = Val("&H" & Right("0000" & Hex(anzahl * 16), 2))
    ilangelaenge = Val("&H" & Left(Right("0000" & Hex(anzahl * 16), 4), 2))

    Daten(33) = ilangelaenge
    Daten(34) = ibewert

    schreibauftrag = 35

  End Function

  ''' <summary>
  ''' Builds the 22-byte first init, with its length in byte 3. Bytes 8..21 depend on the current
  ''' station: its Logo flag is checked first, then rack and position 255/255, and otherwise rack
  ''' and position are placed in bytes 20-21. It reads SK(gAuftrag.Station), so it must run for the
  ''' job's station.
  ''' </summary>
  Function InitCPU_1(ByVal Rack As Byte, ByVal Position As Byte, ByRef BA() As Byte) As Short

    BA(0) = 3
    BA(1) = 0
    BA(2) = 0
    BA(3) = 22
    BA(4) = 17
    BA(5) = 224
    BA(6) = 0
    BA(7) = 0


    If SK(gAuftrag.Station).Logo Then
      If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init to SIEMENS LOGO!", 0, MyArray)
      BA(8) = 1
      BA(9) = 0
      BA(10) = 0
      BA(11) = 193
      BA(12) = 2
      BA(13) = 2
      BA(14) = 0
      BA(15) = 194
      BA(16) = 2
      BA(17) = 2
      BA(18) = 0
      BA(19) = 192
      BA(20) = 1
      BA(21) = 9
    ElseIf (Rack = 255) And (Position = 255) Then
      'Settings-1 S7-200
      If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init to S7-200", 0, MyArray)
      BA(8) = 0
      BA(9) = 2
      BA(10) = 0
      BA(11) = 192
      BA(12) = 1
      BA(13) = 10
      BA(14) = 193
      BA(15) = 2
      BA(16) = 77
      BA(17) = 87
      BA(18) = 194 '0xc2
      BA(19) = 2
      BA(20) = 77
      BA(21) = 87
    Else
      If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "InitCPU1 to S7 TSAP=" & Rack.ToString & "/" & Position.ToString, 0, MyArray)
      'Settings-1 S7
      BA(8) = 0
      BA(9) = 136
      BA(10) = 0
      BA(11) = 192
      BA(12) = 1
      BA(13) = 10
      BA(14) = 193
      BA(15) = 2
      BA(16) = 1
      BA(17) = 1
      BA(18) = 194 '0xc2
      BA(19) = 2
      BA(20) = Rack
      BA(21) = Position
    End If

    InitCPU_1 = 22

  End Function

  ''' <summary>
  ''' Builds the 25-byte second init, with its length in byte 3; for a station with the Logo flag,
  ''' bytes 11-14 and 19-24 are overwritten.
  ''' </summary>
  Function InitCPU_2(ByRef BA() As Byte) As Short
    BA(0) = 3
    BA(1) = 0
    BA(2) = 0
    BA(3) = 25
    BA(4) = 2
    BA(5) = 240
    BA(6) = 128
    BA(7) = 50
    BA(8) = 1
    BA(9) = 0
    BA(10) = 0
    BA(11) = 255
    BA(12) = 255
    BA(13) = 0
    BA(14) = 8
    BA(15) = 0
    BA(16) = 0
    BA(17) = 240
    BA(18) = 0
    BA(19) = 0
    BA(20) = 3
    BA(21) = 0
    BA(22) = 3
    BA(23) = 2
    BA(24) = 238

    If SK(gAuftrag.Station).Logo Then
      BA(11) = 1
      BA(12) = 0
      BA(13) = 0
      BA(14) = 8
      BA(19) = 0
      BA(20) = 1
      BA(21) = 0
      BA(22) = 2
      BA(23) = 1
      BA(24) = 224
    End If

    InitCPU_2 = 25

  End Function

  ''' <summary>
  ''' Blocks the calling thread; since GoForGold runs inside the host's DRANETRA_Auftrag call, every
  ''' wait here stalls the host for that time.
  ''' </summary>
  Sub Sleep(ByVal ms As Integer)
    Thread.Sleep(ms)
  End Sub

  ''' <summary>
  ''' Processes pending Windows Forms messages on the calling thread.
  ''' </summary>
  Sub Doevents()
    System.Windows.Forms.Application.DoEvents()
  End Sub

End Class
