#Region "Imports"
Imports System.Threading.Thread
Imports System.Net.Sockets

#End Region

Partial Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Host callback that receives every log line, error and completion. It must be set through
    ''' HostCallBack before DRANETRA_INIT, which calls it in serial mode and in debug mode.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Dim MyArray(300) As Short 'um varable Datenlänge in Array zu kopieren zur  USTA32 interface Übergabe

    ''' <summary>
    ''' One request as received from the host. DRANETRA_Auftrag fills it from fixed positions of
    ''' iVKKDat: 13 GR, 14 PV, 15 VarTyp, 22 Station, 23 Datenbereich, 24 Offset, 25 Anzahl.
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

        Dim Auftragstyp As Short 'zusätzliches Feld zur speicherung des Auftragstypes

    End Structure

    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure

    Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Integer
        Dim Status As Integer
    End Structure


#Region "Publics"
#Region "Eigenschaft: DRANETRA_Version"
    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
#End Region

#Region "Eigenschaft: HostCalBack"
    ' Diese Eigenschaft wird von der Driverklasse bereitgestellt und enthält die Collection-Klasse (Spracheigenschaft "Friend" )
    ' Diese Collection enthält dann alle verwalteten Host-Instanzen
    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return Me.m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            Me.m_DRANETRA_Status = Value
        End Set
    End Property
#End Region

#Region "DRANETRA_Initialize"
    ''' <summary>
    ''' iVKKInit(9) returns the result to the host: 0 ok, 1000 port number outside 1..99, 1007
    ''' port not open. Element 7 = 1 selects TCP, but this only records the mode; the connection
    ''' is made by the first request.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        'Gestartet vom DDE-Client
        m_KanalNR = KanalNR

        ' Bit 0 of element 19 switches debug logging on. Every request replaces it with bit 0
        ' of iVKKDat(29).
        If (iVKKInit(19) And &H1S) Then DebugMode = True

        If iVKKInit(7) = 1 Then
            m_Modus_TCP = True
            iVKKInit(9) = 0 'Keine Fehler
        Else
            m_Modus_TCP = False

            'Initialise serial port
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000 'Initialize failure, check Com Port number
                Exit Sub
            End If

            ' An already open port is closed and given 500 ms before it is reconfigured and
            ' reopened.
            If SerialPort.IsOpen Then
                SerialPort.Close()
                Sleep(500)
            End If

            SerialPort.PortName = "COM" & iVKKInit(1).ToString()

            SerialPort.BaudRate = 38400
            SerialPort.Parity = IO.Ports.Parity.None
            SerialPort.DataBits = 8
            SerialPort.StopBits = IO.Ports.StopBits.One
            SerialPort.Handshake = IO.Ports.Handshake.None
            SerialPort.WriteBufferSize = 5 * 128
            SerialPort.ReadBufferSize = 5 * 128
            SerialPort.DiscardNull = False
            iVKKInit(9) = 0 ' reset error conditions
            Try
                SerialPort.Open()
            Catch
            End Try

            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007 'Port could not be opened
            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver COM" & iVKKInit(1).ToString() & " 38400,8,N,1", Nothing, MyArray)
            End If
            AddHandler SerialPort.DataReceived, AddressOf SeriellDataReceived

        End If

        IsRunning = False
        BinNochDran = False
        If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", Nothing, MyArray)

        ' Element 4 plus one, e.g. 0 gives a tolerance of 1.
        Fehlertoleranz = iVKKInit(4) + 1 'Tempo Fehlertoleranz
        Dim fPkt As Double = 3.14
        ' CDbl parses with the current culture. With a dot as decimal separator "3.14" equals
        ' 3.14 and Punkt is True; with a comma as separator the parsed value differs and Punkt
        ' is False.
        If CDbl("3.14") = fPkt Then Punkt = True Else Punkt = False 'in Abhängigkeit von den "Regionalen Eistellungen" für Punkt oder Komma entscheiden 


    End Sub
#End Region

#Region "DRANETRA_Auftrag"
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        m_AuftragNR = AuftragNR
        'Übertragen der Daten in Driver-Auftragsstrukturen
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

        '********************************************************************************************
        'Auftragsbearbeitung abhängig von Auftragstyp
        Dim I As Short
        Dim myPort As Integer = 5300

        gAuftrag.Auftragstyp = iVKKDat(1) 'Typ des Auftrages (Read/Wirte/Init)

        ' MyArray has 301 elements, so iVKKDat may have at most 301. The whole array is passed
        ' back to the host with every error or completion.
        For I = 0 To UBound(iVKKDat) 'ganzes Array kopieren zur Übergabe and Usta32 interface, bis auf Init und Stop....
            MyArray(I) = iVKKDat(I)
        Next

        If ((iVKKDat(29) And &H1S) > 0) Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ' The TCP connection is built only while initDone is False. A broken read or write
        ' clears it, so the next request reconnects. Old stream and client are closed first,
        ' and errors while closing are ignored.
        If initDone = False And m_Modus_TCP Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init: " & gAuftrag.ServerName & "; " & gAuftrag.TopicName, Nothing, MyArray)
            Try
                If Stream IsNot Nothing Then
                    Stream.Close()
                    Stream = Nothing
                End If
            Catch
            End Try
            Try
                If TCPClient IsNot Nothing Then
                    TCPClient.Close()
                    TCPClient = Nothing
                End If
            Catch
            End Try
            Try
                ' "host:port" overrides the default port 5300, e.g. "ups:5301" connects to
                ' host "ups" on port 5301. Only a single colon is accepted. A non-numeric port
                ' throws and ends in error 402.
                If gAuftrag.ServerName.IndexOf(":") > 0 Then
                    Dim pa As String() = gAuftrag.ServerName.Split(":"c)
                    If pa.Length = 2 Then
                        gAuftrag.ServerName = pa(0)
                        myPort = CInt(pa(1))
                    End If
                End If
                TCPClient = New System.Net.Sockets.TcpClient
                TCPClient.Connect(gAuftrag.ServerName, myPort)
                Stream = TCPClient.GetStream()
                initDone = True
                Stream.ReadTimeout = 500
                Stream.WriteTimeout = 500
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & gAuftrag.ServerName & ":" & myPort, Nothing, MyArray)
            Catch
                Me.m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connecting to " & gAuftrag.ServerName & ":" & myPort & " failed", 402, MyArray)
                Exit Sub
            End Try
        End If

        ' In serial mode requests are processed only once the port is open.
        If m_Modus_TCP = False And initDone = False Then 'serielle Init
            If SerialPort.IsOpen Then initDone = True
        End If


        If initDone Then

            ' Type 2 reads from the device. Type 3 completes at once with the copied request
            ' data. Any other type is ignored.
            Select Case gAuftrag.Auftragstyp
                Case 2

                    Select Case gAuftrag.Datenbereich
                        Case 0 To 48

                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Auftrag: Server: " & gAuftrag.ServerName & ", DB:" & gAuftrag.Datenbereich & ", Anz:" & gAuftrag.Anzahl & ", Offset: " & gAuftrag.Offset, Nothing, MyArray)

                            Dim myResult() As Short
                            ' Results start at MyArray(30), so the first 30 elements still
                            ' carry the request data. The largest result, 36 values, ends at
                            ' index 65.
                            myResult = SendRequestGetResponse()
                            If myResult IsNot Nothing Then
                                For idx As Integer = 0 To myResult.Length - 1
                                    MyArray(30 + idx) = myResult(idx)
                                Next
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Else
                                Me.m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") returned nothing", 505, MyArray)
                            End If
                        Case Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") " & "Datenbereich not supported (" & gAuftrag.Datenbereich & ")", 100, MyArray)
                    End Select

                Case 3
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            End Select
        End If

        BinNochDran = False

    End Sub

#End Region

#Region "DRANETRA_Beenden"
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        'Gestartet von Client
        Try
            ' The TCP objects and the serial port are closed here; initDone is cleared so that
            ' the next request connects again. A failing stream does not keep the client or the
            ' port open.
            If Stream IsNot Nothing Then Stream.Close()
        Catch
        End Try
        Try
            If TCPClient IsNot Nothing Then TCPClient.Close()
            RemoveHandler SerialPort.DataReceived, AddressOf SeriellDataReceived
            If SerialPort.IsOpen Then SerialPort.Close()

        Catch threadEx As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try
        initDone = False
    End Sub
#End Region


#End Region

#Region "Allgemeine Struktu"


#End Region
End Class
