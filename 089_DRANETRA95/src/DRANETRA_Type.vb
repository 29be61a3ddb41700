' Driver class that lets a host program read and write heating-device values over one TCP
' connection to a controller, exchanging data with the host through a Short array of 301 words.
' Each order enters through DRANETRA_Auftrag, which copies the order words into MyArray and calls
' GoforGold. On the first order, or after the link drops, GoforGold connects, reads the
' controller's greeting and decodes its H, M, C and L sections in that order into thisCube, a list
' of rooms that hold device records. Read orders find a device by its running number through
' DeviceNumber and place values from word 30 on. Write orders send an "s:" command through
' setTemperaturMode, setTemp and getCommandString, and completed orders are reported through
' HostCallBack's DRANETRA_AuftragFertig, or DRANETRA_Fehler on an exception.
Option Explicit On
Imports System.Threading

Imports System.Net.Sockets

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type


    ''' <summary>
    ''' Snapshot of the current order, taken from fixed word positions of iVKKDat in
    ''' DRANETRA_Auftrag. GoforGold reads Station, VarTyp, Datenbereich, Offset, Auftragstyp and
    ''' GlobalName from it, and ServerName becomes the host it connects to.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Word buffer shared with the host, with bounds 0 to 300, so 301 words. DRANETRA_Auftrag
    ''' copies the order words into it, read orders place their results from index 30 on, and write
    ''' orders take their values from indices 30 and 31. The whole array is passed back in every
    ''' DRANETRA_AuftragFertig and DRANETRA_Fehler call.
    ''' </summary>
    Dim MyArray(300) As Short
    Dim incoming(300) As Short
    ''' <summary>
    ''' Number of the order in progress, echoed back in the completion and error callbacks.
    ''' </summary>
    Dim m_AuftragNR As Short
    Const Version As String = "v1.0.1 MAX!Cube"
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every callback.
    ''' </summary>
    Dim m_KanalNR As Short

    ''' <summary>
    ''' Must be set before DRANETRA_INIT in debug mode and before any order, since both call through it.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    Public initDone As Boolean = False
    Dim SK(255) As System.Net.Sockets.TcpClient
    Dim SK_Status(255) As Short
    Dim Fehlertoleranz As Short

    ''' <summary>
    ''' Stores the channel number, reads the debug flag from bit 0 of iVKKInit(19) and writes 0 back
    ''' into iVKKInit(9) through the ByRef array. It does not connect: the first order opens the
    ''' connection in GoforGold.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Dim x As Integer

        Const MeineMethode As String = "DRANETRA_Type.INIT"

        m_KanalNR = KanalNR
        '--------------------------------------------------------------
        'Debug Mode überprüfen
        If (iVKKInit(19) And 1) <> 0 Then
            ' DebugMode is only switched on here. Each order later sets it again from its own word
            ' 29.
            DebugMode = True
        End If

        '--------------------------------
        iVKKInit(9) = 0 ' Handshake deaktivieren
        IsRunning = False
        BinNochDran = False
        '--------------------------------------------------------------
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        Fehlertoleranz = iVKKInit(4) + 1

    End Sub

    Dim Timer1 As New System.Windows.Forms.Timer

    Dim z1 As Integer
    Dim Ergebnis As String
    Dim Zeit0 As Long
    Dim Zeit1 As Long
    Dim Zeit2 As Long
    Dim Zeit3 As Long
    Dim Zeile As Short

    Dim Counter As Integer = 0
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Private minSetTemp As Integer = 5
    Private maxSetTemp As Integer = 30
    Dim AuftragsCounter As Integer = 0
    Dim starting As Boolean = True
    Dim lastRefresh As Date
    Dim DutyCycle As Integer = 0
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    Dim IsRunning As Boolean
    Dim BinNochDran As Boolean
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, _
    ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' Diese Prozedur wird aufgerufen, wenn Auftrag von der SPS zum Modul gesendet wurde
        ' iVKKDat enthält alle Aufträge von der SPS
        ' MyArray muss vollständig mit allen möglichen Aufträgen gefüllt werden (siehe DRANETRA_Initialize)
        ' wird iDRANETRADat verändert, so werden diese Send werte geschickt
        ' Entweder iVKKDat oder MyArray angeben. es kann nicht gleichzeitig gesendet werden.

        If Timer1.Enabled = False And Ergebnis = "" Then

            ' An order is only taken while the timer is off and Ergebnis is empty. Ergebnis starts
            ' as Nothing, which VB compares equal to "", and GoforGold's Finally clears it again.
            ' A refused order still reaches BinNochDran = False, without any callback.
            m_AuftragNR = AuftragNR

            ' Fixed word positions of the order block: 22 is the station, the running device
            ' number that DeviceNumber resolves (both 0 and 1 map to the first device of the first
            ' room). Then 13 and 14 hold GR and PV, 15 VarTyp, 23 Datenbereich, 24 Offset and 25
            ' Anzahl, and 1 holds the order type, which GoforGold treats as 2 for read and 3 for
            ' write.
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

            ' Copies the whole order block, so the header words go back to the host unchanged
            ' beside the results at index 30 and above. iVKKDat may have at most 301 elements: a
            ' larger upper bound overruns MyArray and throws here, outside any Try.
            For i As Short = 0 To UBound(iVKKDat)
                MyArray(i) = iVKKDat(i)
            Next

            '--------------------------------------------------------------
            ' Debug Mode
            If (iVKKDat(29) And 1) <> 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If
            '--------------------------------------------------------------

            Zeit0 = Environment.TickCount

            ' GoforGold runs synchronously on the caller's thread, so the order is answered before
            ' this call returns.
            GoforGold()

        End If

        ' Cleared whether or not the order was accepted.
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Closes the socket and clears the decoded lists. Because resetVars sets starting, the next
    ''' order reconnects and reloads everything. Exceptions from the reset are caught here.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            resetVars()
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs one order against the cached device data. It reconnects if needed, refreshes device
    ''' status when a minute has passed, then dispatches on Auftragstyp and Datenbereich. Read
    ''' values come from the decoded data in thisCube, or from DutyCycle, and not from a fresh
    ''' query. They are therefore as old as the last refresh, and a refresh only happens when an
    ''' order arrives at least a minute after the previous one.
    ''' </summary>
    Public Sub GoforGold()
        Try
            '---------------------------------------------------------------------------------
            Dim Station As Byte = gAuftrag.Station

            ' Socket.Connected only reflects the most recent send or receive, so a dropped link is
            ' usually seen here only after an earlier read or write has failed. resetVars then
            ' sets starting, so the block below reconnects within this same order.
            If Not starting AndAlso (NetworkStream Is Nothing OrElse Not TCPClient.Client.Connected) Then resetVars()
            ' Runs on the first order and after the link is lost: connect and load the full state.
            ' starting is cleared before connecting, and only resetVars sets it again.
            If starting Then
                starting = False
                ' ServerName from the order, already trimmed in DRANETRA_Auftrag, is used as the
                ' host name or address. The port is fixed.
                IP = gAuftrag.ServerName
                Port = 62910
                connectToCube(IP, Port)
                ' The one-second pause lets the controller's greeting arrive before onStartUp's
                ' single Read. Whatever has not arrived by then is left in the stream.
                Thread.Sleep(1000)
                onStartUp()
                lastRefresh = DateTime.Now
            End If


            ' AuftragsCounter counts orders since the last refresh and is only reset here.
            AuftragsCounter += 1
            ' Orders drive the refresh, not a timer. With an order every 10 seconds it runs about
            ' every sixth order, and with no orders no refresh happens.
            If (DateTime.Now - lastRefresh).TotalMinutes >= 1 Then
                AuftragsCounter = 0
                lastRefresh = DateTime.Now
                refreshLMessage()
            End If
            '---------------------------------------------------------------------------------
            Select Case gAuftrag.Auftragstyp

                '--------------------------------------------------------------------------------
                '--- FROM PUMA TO OPC S (READING)-----------------------------------------------
                '--------------------------------------------------------------------------------

                Case 2
                    Select Case gAuftrag.Datenbereich
                        Case 0%  'Halbwort-Kanaele (GR = 0)
                            ' If the lookup throws, the error goes on to the outer Catch, which
                            ' reports it through DRANETRA_Fehler.
                            Try
                                ' getTemperatur returns the measured value for type 3 devices, the
                                ' set point for types 1 and 2, and 0 for any other type.
                                Dim temperatur As Single = getTemperatur(Station)
                                ' VarTyp 5 returns the raw Single as two words, with the first two
                                ' bytes in MyArray(30), so 20.0 comes out as 0 and 16800 on a
                                ' little-endian host. Other types get the value converted to a
                                ' Short, which VB rounds half to even: 20.5 gives 20 and 21.5
                                ' gives 22.
                                If gAuftrag.VarTyp = 5 Then
                                    Dim TempByteArray(4) As Byte
                                    TempByteArray = BitConverter.GetBytes(temperatur)
                                    Me.MyArray(30) = B2I(TempByteArray(0), TempByteArray(1))
                                    Me.MyArray(31) = B2I(TempByteArray(2), TempByteArray(3))
                                Else
                                    Me.MyArray(30) = temperatur
                                End If


                            Catch ex As Exception
                                Throw
                            End Try

                        Case 1%  'Variablen ab Datenbaustein
                            ' Copies all 15 info words into MyArray(30) to (44). getInfoArray
                            ' describes the layout, and Offset is not applied here.
                            Dim myInfoArray() As Short = getInfoArray(Station)
                            For i As Integer = 0 To myInfoArray.Length - 1
                                MyArray(30 + i) = myInfoArray(i)
                            Next

                        Case 2%  'Wochenprogramm
                            ' Offset picks where in the 386-word weekly table copying begins. The
                            ' loop stops before the table's last index 385, so Offset 200 copies
                            ' words 200 to 384 into MyArray(30) to (214).
                            Dim weeklyArray() As Short = getWeeklyProgrammArray(Station)
                            For i As Integer = 0 To 250
                                If i + gAuftrag.Offset >= weeklyArray.Length - 1 Then
                                    Exit For
                                Else
                                    MyArray(30 + i) = weeklyArray(i + gAuftrag.Offset)
                                End If
                            Next

                        Case 3%  'Ventilstellung als halbwort
                            Dim valvePos As Short
                            ' 0 for devices other than types 1 and 2.
                            valvePos = getValvePos(Station)
                            MyArray(30) = valvePos

                        Case 4%  'Device config als Array

                            ' Copies from Offset to the end of the 61-word config table, so Offset
                            ' 10 copies words 10 to 60 into MyArray(30) to (80). An Offset above
                            ' 60 copies nothing.
                            Dim configArray() As Short = getDeviceConfigArray(Station)
                            For i As Integer = 0 To configArray.Length - 1 - gAuftrag.Offset
                                MyArray(30 + i) = configArray(i + gAuftrag.Offset)
                            Next

                        Case 5%  'Temperaturmodus als halbwort
                            ' The mode is the 0 to 3 value that decodeStatus2 takes from the two
                            ' low status bits.
                            MyArray(30) = getMode(Station)

                        Case 6%  'Duty Cycle
                            ' DutyCycle holds the value from the reply to the last write that got
                            ' one, and 0 before any.
                            MyArray(30) = DutyCycle

                    End Select

                    ' Completes the read with the results in MyArray. A Datenbereich outside 0 to
                    ' 6 falls through and completes with the order words unchanged.
                    Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                    '--------------------------------------------------------------------------------
                    '-- FROM OPC TO PUMA (WRITING) ------------------------------------------------
                    '--------------------------------------------------------------------------------

                Case 3
                    Select Case gAuftrag.Datenbereich
                        Case 0
                            Dim TempVarTyp As Byte = 0
                            Dim TempGlobalname As String = ""
                            ' GlobalName may carry "%%" followed by one digit that picks the mode.
                            ' Only 0 and 1 are kept and anything else becomes 0, so "Room%%1"
                            ' sends mode 1. A missing or non-digit character after "%%" throws;
                            ' the outer Catch reports it through DRANETRA_Fehler and the order is not
                            ' completed.
                            Dim TempIndex As Integer = gAuftrag.GlobalName.IndexOf("%%")
                            If TempIndex > -1 Then
                                TempVarTyp = gAuftrag.GlobalName.Substring(TempIndex + 2, 1)
                                If Not (TempVarTyp = 0 Or TempVarTyp = 1) Then
                                    TempVarTyp = 0
                                End If
                            End If
                            ' Types 0, 2, 3 and 7 take word 30 as a plain number, and types 4 and
                            ' 5 combine words 30 and 31. Any other VarTyp leaves myFloatvalue at
                            ' 0, which is then sent as the temperature.
                            Dim myFloatvalue As Single
                            Select Case gAuftrag.VarTyp
                                Case 0%, 2%, 3, 7%
                                    myFloatvalue = Me.MyArray(30)
                                Case 4, 5
                                    Dim myIntval1, myIntval2 As Short
                                    myIntval1 = Me.MyArray(30)
                                    myIntval2 = Me.MyArray(31)
                                    Dim myByte1(2), myByte2(2) As Byte
                                    Dim myByteFull(4) As Byte
                                    ' Rebuilds the Single from two words, low word in MyArray(30),
                                    ' the inverse of the read path: 0 and 16812 give 21.5. Type 4
                                    ' is a DINT from the same two words: 21 and 0 give 21.
                                    If gAuftrag.VarTyp = 5 Then ' Single-Werte werden in 2 Short-Werte zerlegt
                                        myByte1 = BitConverter.GetBytes(myIntval1)
                                        myByte2 = BitConverter.GetBytes(myIntval2)
                                        myByte1.CopyTo(myByteFull, 0)
                                        myByte2.CopyTo(myByteFull, 2)
                                        myFloatvalue = BitConverter.ToSingle(myByteFull, 0)
                                    Else
                                        ' (myIntval1 And &HFFFF) widens the low word to Integer
                                        ' and strips its sign, so -1 and 0 give 65535 rather than
                                        ' -1.
                                        myFloatvalue = myIntval2 * 65536 + (myIntval1 And &HFFFF)
                                    End If
                            End Select
                            ' Sends mode and temperature together. The mode comes only from
                            ' GlobalName, so a write without "%%" in it always goes out as mode 0.
                            setTemperaturMode(TempVarTyp, myFloatvalue, Station)
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        ' Datenbereich 1 to 4 and 6 send nothing to the device and only confirm
                        ' the order with MyArray unchanged.
                        Case 1%

                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        Case 2%
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        Case 3%
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        Case 4%
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Case 5%
                            Dim mode As Short
                            ' The new mode comes from word 30, and passing -1.0 keeps the device's
                            ' current set point. Word 30 must fit in a Byte: values outside 0 to
                            ' 255 throw on the conversion and end in DRANETRA_Fehler.
                            ' getCommandString only builds a command for modes 0 and 1.
                            mode = MyArray(30)
                            setTemperaturMode(mode, -1.0F, Station)

                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Case 6%
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    End Select
            End Select

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' Any exception here ends the order through DRANETRA_Fehler instead of DRANETRA_AuftragFertig.
            Me.m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Me.Zeile.ToString & " " & ex.ToString, 9000 + Me.Zeile, MyArray)
        Finally
            IsRunning = False
            ' Clearing Ergebnis re-opens DRANETRA_Auftrag for the next order.
            Ergebnis = ""
        End Try
    End Sub


    ''' <summary>
    ''' Joins two bytes into a Short in the machine's byte order, so on a little-endian host Byte1
    ''' is the low byte: B2I(&amp;H34, &amp;H12) gives &amp;H1234, which is 4660. The read path
    ''' passes a Single's bytes in order, so B2I reverses BitConverter.GetBytes.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim ByteArray(2) As Byte
        ByteArray(0) = Byte1
        ByteArray(1) = Byte2
        B2I = BitConverter.ToInt16(ByteArray, 0)
    End Function

    ''' <summary>
    ''' Splits a Single into the first and second 16-bit halves of its BitConverter bytes. On a
    ''' little-endian host 19.0 gives Wert1 0 and Wert2 16792.
    ''' </summary>
    Private Sub S2W(ByVal SWert As Single, ByRef Wert1 As Short, ByRef Wert2 As Short)
        Dim ByteArray(4) As Byte
        ByteArray = BitConverter.GetBytes(SWert)
        Wert1 = BitConverter.ToInt16(ByteArray, 0)
        Wert2 = BitConverter.ToInt16(ByteArray, 2)
    End Sub

    ''' <summary>
    ''' Returns the first two bytes of the Integer as BitConverter lays them out, so on a
    ''' little-endian host 300 gives 44 and 1 and the higher bytes are dropped.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Integer, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim ByteArray(2) As Byte
            ByteArray = BitConverter.GetBytes(iWert)
            bWert1 = ByteArray(0)
            bWert2 = ByteArray(1)

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same split for a Short: 300 gives 44 and 1 on a little-endian host.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim ByteArray(2) As Byte
            ByteArray = BitConverter.GetBytes(iWert)
            bWert1 = ByteArray(0)
            bWert2 = ByteArray(1)

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

        End Try
    End Sub

    ' System-Verzögerung, die Schnittstelle und Applikation nicht anhält
    Public Sub Sleep(ByVal ms As Integer)                 ' Delay = Wartezeit in Millisekunden
        ' Thread.Sleep blocks the calling thread for ms milliseconds, and no messages are
        ' processed in the meantime.
        System.Threading.Thread.Sleep((ms))
    End Sub

    Public Sub Doevents()
        ' Processes pending Windows Forms messages on the calling thread before returning.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    '--------------------------------------------VariablenArray------------------
    Private Function getTemperatur(ByVal DeviceNr As Integer) As Single
        Dim deviceIndex, roomIndex, Type As Integer
        Dim result As Single
        result = 0.0F
        roomIndex = 0
        deviceIndex = 0
        Type = 0
        ' DeviceNumber leaves both indices at their preset 0 when DeviceNr exceeds the device
        ' count, so an unknown number reads the first device of the first room.
        DeviceNumber(DeviceNr, roomIndex, deviceIndex)
        ' Only decodeLMessage builds thisCube.Rooms. Before that it is Nothing and this lookup
        ' throws, which GoforGold reports.
        Type = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).Type
        If Type = 3 Then
            result = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).aktTemp
        End If
        If Type = 1 Or Type = 2 Then
            result = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).TempSetPoint
        End If
        getTemperatur = result
    End Function

    Private Function getMode(ByVal DeviceNr As Integer) As Short
        Dim deviceIndex, roomIndex As Integer
        Dim result As Short
        result = 0S
        roomIndex = 0
        deviceIndex = 0
        DeviceNumber(DeviceNr, roomIndex, deviceIndex)
        ' The mode is read for any device type, without a type check.
        Dim thisRoom As Room = thisCube.Rooms(roomIndex)
        Dim thisDevice As Device = thisRoom.DeviceList(deviceIndex)
        result = thisDevice.Status2Dec.Mode
        getMode = result
    End Function

    Private Function getValvePos(ByVal DeviceNr As Integer) As Short
        Dim deviceIndex, roomIndex, Type As Integer
        Dim result As Short
        result = 0S
        roomIndex = 0
        deviceIndex = 0
        Type = 0
        DeviceNumber(DeviceNr, roomIndex, deviceIndex)
        Type = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).Type
        If Type = 1 Or Type = 2 Then
            result = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).ValvePos
        End If
        getValvePos = result
    End Function

    ''' <summary>
    ''' Turns a running device number, counted from 1, into a position in thisCube.Rooms and an
    ''' index in that room's DeviceList, counting rooms in list order. With rooms of 2 and 3
    ''' devices, DeviceNr 4 reaches a total of 5 in room 1, giving deviceIndex 3 + 4 - 5 - 1 = 1,
    ''' the second device there.
    ''' </summary>
    Private Sub DeviceNumber(ByVal DeviceNr As Integer, ByRef roomNumber As Integer, ByRef deviceIndex As Integer)
        If DeviceNr = 0 Then
            'Cube
            roomNumber = 0
            deviceIndex = 0
        Else
            Dim roomCount As Integer = thisCube.Rooms.Count
            Dim TotalDevices As Integer = 0
            Dim devices(roomCount) As Integer

            For Location As Integer = 0 To roomCount - 1
                devices(Location) = thisCube.Rooms.Item(Location).DeviceList.Count
                TotalDevices = TotalDevices + devices(Location)

                If TotalDevices >= DeviceNr Then
                    roomNumber = Location
                    deviceIndex = devices(Location) + DeviceNr - TotalDevices - 1
                    Exit For
                End If
            Next Location
        End If
    End Sub

    ''' <summary>
    ''' Builds 15 words. Each Single is split by S2W, first half first: the set point or measured
    ''' temperature goes in words 0-1, the valve position in 2-3, and the comfort, eco, maximum and
    ''' minimum temperatures in 4-5, 6-7, 8-9 and 10-11. The mode goes in word 12 and the battery
    ''' flag in 13, and word 14 stays 0.
    ''' </summary>
    Private Function getInfoArray(ByVal devicenr As Integer) As Short()
        Dim infoArray(14) As Short

        Dim temperatur As Single
        Dim intTemp1 As Short
        Dim intTemp2 As Short

        Dim roomIndex As Integer = 0
        Dim deviceIndex As Integer = 0
        Dim Type As Integer = 0

        DeviceNumber(devicenr, roomIndex, deviceIndex)
        Dim thisRoom As Room = thisCube.Rooms(roomIndex)
        Dim thisDevice As Device = thisRoom.DeviceList(deviceIndex)
        Type = thisDevice.Type
        intTemp1 = 0
        intTemp2 = 0
        ' For types other than 1, 2 and 3, temperatur stays 0, so words 0 and 1 are 0.
        If Type = 3 Then
            thisRoom = thisCube.Rooms(roomIndex)
            thisDevice = thisRoom.DeviceList(deviceIndex)
            temperatur = thisDevice.aktTemp
        End If
        'Solltemperatur
        If Type = 1 Or Type = 2 Then
            thisRoom = thisCube.Rooms(roomIndex)
            thisDevice = thisRoom.DeviceList(deviceIndex)
            temperatur = thisDevice.TempSetPoint
        End If
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(0) = intTemp1
        infoArray(1) = intTemp2

        'Ventilposition
        If Type = 1 Or Type = 2 Then
            thisRoom = thisCube.Rooms(roomIndex)
            thisDevice = thisRoom.DeviceList(deviceIndex)
            temperatur = thisDevice.ValvePos
        Else
            ' Devices of other types report 101.0 here instead of a position.
            temperatur = 101.0F
        End If
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(2) = intTemp1
        infoArray(3) = intTemp2

        'komfort Temperatur
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        temperatur = thisDevice.comfTemp
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(4) = intTemp1
        infoArray(5) = intTemp2

        'eco Temperatur
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        temperatur = thisDevice.EcoTemp
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(6) = intTemp1
        infoArray(7) = intTemp2

        'maximale Temperatur
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        temperatur = thisDevice.MaxSetPointTemp
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(8) = intTemp1
        infoArray(9) = intTemp2

        'minimale Temperatur
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        temperatur = thisDevice.MinSetPointTemp
        S2W(temperatur, intTemp1, intTemp2)
        infoArray(10) = intTemp1
        infoArray(11) = intTemp2

        'Modus
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        infoArray(12) = thisDevice.Status2Dec.Mode

        'Battery Low
        thisRoom = thisCube.Rooms(roomIndex)
        thisDevice = thisRoom.DeviceList(deviceIndex)
        ' Inverted: 0 means the battery-low bit was set, 1 means it was clear.
        If thisDevice.Status2Dec.BatteryLow Then
            infoArray(13) = 0
        Else
            infoArray(13) = 1
        End If

        getInfoArray = infoArray
    End Function

    ''' <summary>
    ''' Lays the weekly schedule out in 7 blocks of 55 words, each starting at day * 55. Word 0 of a
    ''' block is the day number, followed by 13 switch points of 4 words each: the temperature as
    ''' two S2W halves, the hour and the minute. Words 53 and 54 of each block stay 0, and a switch
    ''' time of 390 minutes is stored as 6 and 30.
    ''' </summary>
    Private Function getWeeklyProgrammArray(ByVal devicenr As Integer) As Short()
        Dim resultArray(385) As Short

        Dim roomIndex As Integer = 0
        Dim deviceIndex As Integer = 0
        DeviceNumber(devicenr, roomIndex, deviceIndex)
        Dim actRoom As Integer = 0
        Dim actDay As Integer
        Dim tempIntHigh As Short = 0
        Dim tempIntLow As Short = 0

        Dim thisRoom As Room = thisCube.Rooms(roomIndex)
        Dim thisDevice As Device = thisRoom.DeviceList(deviceIndex)

        ' Devices of other types return all zeros.
        Select Case thisDevice.Type
            Case 1, 2, 3
                Dim actTime As Integer
                Dim actDefinedTempLevel As Single
                Dim i As Integer = 0
                ' If decodeDay or decodeWeeklyProgramm left a day or its arrays unset, the first
                ' access to it throws. The empty Catch then returns the words filled so far, with
                ' the rest 0.
                Try
                    For actDay = 0 To 6
                        i = 1
                        actRoom = actDay * 55
                        resultArray(0 + actRoom) = actDay
                        i = 2
                        i = 3
                        For actTime = 0 To 12
                            i = 4
                            thisRoom = thisCube.Rooms(roomIndex)
                            thisDevice = thisRoom.DeviceList(deviceIndex)
                            actDefinedTempLevel = thisDevice.weeklyProgrammDec.days(actDay).Temperatur(actTime)
                            S2W(actDefinedTempLevel, tempIntHigh, tempIntLow)
                            resultArray(1 + actTime * 4 + actRoom) = tempIntHigh
                            resultArray(2 + actTime * 4 + actRoom) = tempIntLow
                            i = 5
                            resultArray(3 + actTime * 4 + actRoom) = thisDevice.weeklyProgrammDec.days(actDay).Time(actTime) \ 60
                            i = 6
                            resultArray(4 + actTime * 4 + actRoom) = thisDevice.weeklyProgrammDec.days(actDay).Time(actTime) Mod 60
                        Next actTime
                    Next actDay
                Catch ex As Exception

                End Try

        End Select
        getWeeklyProgrammArray = resultArray
    End Function


    '--------------------------------------Aufrufe für setTemeratur und Mode-------------------------------------------
    Private Function replaceUmlaute(ByVal stringWU As String) As String
        ' Spells each umlaut as two letters before names are encoded. Otherwise ASCII.GetBytes
        ' would turn each one in the device name into '?', and UTF8 would give it two bytes in the
        ' room name.
        stringWU = stringWU.Replace("ä", "ae")
        stringWU = stringWU.Replace("ö", "oe")
        stringWU = stringWU.Replace("ü", "ue")
        stringWU = stringWU.Replace("Ä", "Ae")
        stringWU = stringWU.Replace("Ö", "Oe")
        stringWU = stringWU.Replace("Ü", "Ue")
        replaceUmlaute = stringWU
    End Function

    ''' <summary>
    ''' Packs device identity into 61 words, two characters per word. The room name goes in words 0
    ''' to 14 (up to 30 bytes), the room's list position in 15, the device name in 16 to 40 (up to
    ''' 50 bytes) and the type in 41. The serial number fills 42 to 46 and the RFAd text 47 to 51.
    ''' Longer text is cut at the word limit, and unused words stay 0.
    ''' </summary>
    Private Function getDeviceConfigArray(ByVal devicenr As Integer) As Short()
        Dim byteArray() As Byte
        Dim roomIndex As Integer = 0
        Dim deviceIndex As Integer = 0
        DeviceNumber(devicenr, roomIndex, deviceIndex)

        Dim name As String = replaceUmlaute(thisCube.Rooms(roomIndex).DeviceList(deviceIndex).Name)
        ' Padding to an even length keeps the last character. toINT16andCopy stops at the first
        ' pair that runs past the bytes, so "Bad" becomes "Bad " and "d " still fills its own
        ' word.
        If name.Length Mod 2 > 0 Then name = name & " "
        Dim deviceType As Short = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).Type
        Dim roomName As String = replaceUmlaute(thisCube.Rooms(roomIndex).Name)
        If roomName.Length Mod 2 > 0 Then roomName = roomName & " "

        Dim serialNumber As String = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).SerialNumber
        Dim RFAd As String = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).RFAd
        byteArray = System.Text.Encoding.UTF8.GetBytes(roomName)


        Dim resultArray(60) As Short

        toINT16andCopy(byteArray, resultArray, 0, 15)
        resultArray(15) = roomIndex
        byteArray = System.Text.Encoding.ASCII.GetBytes(name)
        toINT16andCopy(byteArray, resultArray, 16, 25)

        resultArray(41) = deviceType

        byteArray = System.Text.Encoding.ASCII.GetBytes(serialNumber)
        toINT16andCopy(byteArray, resultArray, 42, 5)

        byteArray = System.Text.Encoding.ASCII.GetBytes(RFAd)
        toINT16andCopy(byteArray, resultArray, 47, 5)

        getDeviceConfigArray = resultArray

    End Function

    ''' <summary>
    ''' Writes length words from word start, each built from two bytes with the first byte in the
    ''' high half on a little-endian host, so "AB" gives 65 * 256 + 66 = 16706. When a pair reaches
    ''' past byteArray, the exception is caught and the remaining words keep their previous value.
    ''' </summary>
    Private Sub toINT16andCopy(ByVal byteArray() As Byte, ByRef resultArray() As Short, ByRef start As Short, ByRef length As Short)
        Try
            Dim j As Short = 0
            For i As Short = start To start + length - 1
                If j / 2 < byteArray.Length Then
                    resultArray(i) = B2I(byteArray(1 + j), byteArray(0 + j))
                End If
                j = j + 2
            Next
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Resolves the device, turns its RFAd text back into an Integer and passes it to setTemp with
    ''' the room's list position. A Temperatur of exactly -1.0 means the device's current set point
    ''' is kept.
    ''' </summary>
    Private Sub setTemperaturMode(ByVal mode As Byte, ByVal Temperatur As Single, ByVal devicenr As Integer)
        Dim roomIndex As Integer = 0
        Dim deviceIndex As Integer = 0
        DeviceNumber(devicenr, roomIndex, deviceIndex)
        ' RFAd holds the decimal text that decodeCMessage built from three address bytes.
        ' Converting it back gives the same Integer, so getCommandString recovers the same three
        ' bytes in the same order.
        Dim RFAd As Integer = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).RFAd

        If Temperatur = -1.0F Then Temperatur = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).TempSetPoint
        If mode = -1 Then mode = thisCube.Rooms(roomIndex).DeviceList(deviceIndex).Status2Dec.Mode

        setTemp(Temperatur, mode, RFAd, roomIndex)
    End Sub

    ''' <summary>
    ''' Root of the decoded data: decodeHMessage fills the header fields, and decodeLMessage
    ''' rebuilds Rooms on every status update. All device getters read through it.
    ''' </summary>
    Private thisCube As Cube
    ''' <summary>
    ''' Room records from the M section. The ReDim in decodeMMessage leaves one spare slot after the
    ''' last room.
    ''' </summary>
    Private rooms() As Room
    ''' <summary>
    ''' Device records from the M section, used to give the C section devices their names by serial
    ''' number.
    ''' </summary>
    Private devices() As Device
    ''' <summary>
    ''' Main device records, built from the C section, updated with status from each L section and
    ''' copied into the room lists. Because Device is a Structure, the copies in thisCube.Rooms do
    ''' not follow later changes here, which is why decodeLMessage rebuilds Rooms each time.
    ''' </summary>
    Private deviceBytes(5) As Device
    ''' <summary>
    ''' Status records decoded from the latest L section, one per record, matched to deviceBytes by
    ''' RFAd.
    ''' </summary>
    Private DevicesL(5) As Device

    ''' <summary>
    ''' Reads the greeting with one Read of up to 10001 bytes, splits it into its H, M, C and L
    ''' sections and decodes them in that order. C needs the device names from M, and L needs both
    ''' the C devices and the M rooms.
    ''' </summary>
    Private Sub onStartUp()
        Const bufSize As Integer = 10000
        Dim buffer(bufSize) As Byte
        ' A Read returns whatever has arrived so far, which may be less than the whole greeting.
        Dim bytesRead As Integer = NetworkStream.Read(buffer, 0, buffer.Length)
        Dim messageString As String = System.Text.Encoding.UTF8.GetString(buffer, 0, bytesRead)
        getMessagesOnStart(messageString)
        decodeHMessage(HMsg)
        decodeMMessage(MMsg)
        decodeCMessage(CMsg)
        decodeLMessage(LMsg)
    End Sub

    ''' <summary>
    ''' Drops the connection and the decoded data and sets starting, so the next GoforGold
    ''' reconnects. The H, M and C lists must be empty before the next decode, because
    ''' decodeHMessage and decodeMMessage read fixed positions from the start of their lists.
    ''' thisCube keeps its values until the next decode replaces its fields and Rooms.
    ''' </summary>
    Private Sub resetVars()
        If NetworkStream IsNot Nothing Then NetworkStream.Close()
        If TCPClient IsNot Nothing Then TCPClient.Close()
        NetworkStream = Nothing
        starting = True
        HMessageList.Clear()
        MMessageList.Clear()
        CMessageList.Clear()
        CDeviceList.Clear()
        devices = Nothing
        rooms = Nothing
        deviceBytes = Nothing
        DevicesL = Nothing
    End Sub

    ''' <summary>
    ''' Turns the four Status1 flags into readable text that always ends with the init state. Valid
    ''' and initialized with no other flag gives "valid, initialized".
    ''' </summary>
    Private Function buildStatusMessage1(ByVal Status1Var As Status1) As String
        Dim result As String = ""
        If Status1Var.Valid Then
            result = result & "valid, "
        Else
            result = result & "invalid, "
        End If
        If Status1Var.ErrorBit Then
            result = result & "Error occured, "
        Else
            'no error
        End If
        If Status1Var.Answer Then
            result = result & "L-Message is an answer to a command, "
        Else
            'just update
        End If
        If Status1Var.StatusInit Then
            result = result & "initialized"
        Else
            result = result & "not initialized"
        End If
        buildStatusMessage1 = result
    End Function

    ''' <summary>
    ''' Names mode 0 to 3 and adds battery and link text, so mode 1 with the battery ok and the link
    ''' bit set gives "manual, Battery ok, ".
    ''' </summary>
    Private Function buildStatusMessage2(ByVal Status2Var As Status2) As String
        Dim result As String = ""
        Select Case Status2Var.Mode
            Case 0
                result = result & "auto/week schedule, "
            Case 1
                result = result & "manual, "
            Case 2
                result = result & "vacation, "
            Case 3
                result = result & "boost, "
        End Select

        If Status2Var.BatteryLow Then
            result = result & "Battery low, "
        Else
            result = result & "Battery ok, "
        End If

        If Status2Var.Linkstatus Then
            'ok
        Else
            result = result & "Link error, "
        End If
        buildStatusMessage2 = result

    End Function

    Private HMessageList As New List(Of String) ' Devicelist of the stuff with 
    Private MMessageList As New List(Of String) ' RoomList RoomID Roomname
    Private CMessageList As New List(Of String) ' Config; contains all information of devices plus username
    Private CDeviceList As New List(Of String) ' devicelist with all devices that have a username set in the MAX!Cube Software
    Private LDeviceList As New List(Of Byte()) 'list of the status msgs , Maybe define class for devices with Status

    ''' <summary>
    ''' Raw text of each section as cut by getMessagesOnStart, each starting with its tag, such as
    ''' "H:".
    ''' </summary>
    Private HMsg As String
    Private MMsg As String
    Private CMsg As String
    Private LMsg As String

    ''' <summary>
    ''' Cuts the greeting at the first "H:", "M:", "C:" and "L:" tags, turning InStr's 1-based
    ''' result into 0-based indices. Each section ends two characters before the next tag, so the
    ''' character just before that tag is dropped, and the L section drops the last character of the
    ''' text.
    ''' </summary>
    Private Sub getMessagesOnStart(ByVal text As String)
        Try
            Dim start1 As Integer = InStr(text, "H:") - 1
            Dim start2 As Integer = InStr(text, "M:") - 1
            Dim start3 As Integer = InStr(text, "C:") - 1
            Dim start4 As Integer = InStr(text, "L:") - 1


            ' If a tag is missing, InStr gives 0, its index becomes -1 and a Substring throws. The
            ' empty Catch then leaves the section whose Substring failed, and all sections after
            ' it, at their old values.
            HMsg = text.Substring(start1, start2 - start1 - 1)
            MMsg = text.Substring(start2, start3 - start2 - 1)
            CMsg = text.Substring(start3, start4 - start3 - 1)
            LMsg = text.Substring(start4, text.Length - start4 - 1)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Splits the H section on commas, skipping the two-character tag, and stores fixed fields in
    ''' thisCube: 0 SN, 1 RF, 2 FW, 4 ConID, 6 MemSlots, 7 date, 8 time and 9 clockSet. With fewer
    ''' than ten fields the index throws, and since there is no Try here the exception reaches
    ''' GoforGold's report.
    ''' </summary>
    Private Sub decodeHMessage(ByVal HText As String)
        Dim TempText As String
        Dim TempIndex As Integer = 2
        Dim Index As Integer = InStr(HText, ",")
        While Index > 1 And Index < HText.Length
            ' Index is InStr's 1-based position of the comma, so Substring(TempIndex, Index -
            ' TempIndex - 1) takes the text between the previous comma and this one: "H:ab,cd,..."
            ' yields "ab" and then "cd".
            HMessageList.Add(HText.Substring(TempIndex, Index - TempIndex - 1))
            TempIndex = Index
            Index = InStr(Index + 1, HText, ",")
            If TempIndex = HText.Length - 1 Then Exit While
            If Index < 1 Then Index = HText.Length - 1
        End While

        Dim SN As String = HMessageList(0)
        Dim RF As String = HMessageList(1)
        Dim FW As String = HMessageList(2)
        Dim ConID As String = HMessageList(4)
        Dim MemSlots As String = HMessageList(6)
        Dim dateCube As String = HMessageList(7)
        Dim timeCube As String = HMessageList(8)
        Dim clockSet As String = HMessageList(9)

        ' The date field is three hex pairs joined last pair first, as last.middle.20 followed by
        ' the first, each in decimal without a leading zero.
        dateCube = System.Convert.ToInt16(dateCube.Substring(4, 2), 16) & "." & System.Convert.ToInt16(dateCube.Substring(2, 2), 16) & ".20" & System.Convert.ToInt16(dateCube.Substring(0, 2), 16)
        ' The time field's two hex pairs become hours and minutes, with the minutes padded to two
        ' digits, so "0905" gives "9:05".
        Dim hours As Integer = System.Convert.ToInt16(timeCube.Substring(0, 2), 16)
        Dim minutes As Integer = System.Convert.ToInt16(timeCube.Substring(2, 2), 16)
        Dim minuteString As String = minutes.ToString
        If minutes < 10 Then
            minuteString = "0" & minuteString
        End If
        timeCube = hours.ToString & ":" & minuteString

        thisCube.IP = IP
        thisCube.SN = SN
        thisCube.RF = RF
        thisCube.FW = FW
        thisCube.ConID = ConID
        thisCube.MemSlots = MemSlots
        thisCube.dateCube = dateCube
        thisCube.timeCube = timeCube
        thisCube.clockSet = clockSet
    End Sub

    ''' <summary>
    ''' The third comma field is the Base64 payload. After two skipped bytes comes the room count,
    ''' then for each room its ID, name length, name and a 3-byte address, 5 + name length bytes in
    ''' all, so a room named "Bad" takes 8. Then comes the device count, and for each device its
    ''' type, 3-byte RF address, 10-character serial, name length, name and room ID, 16 + name
    ''' length bytes.
    ''' </summary>
    Private Sub decodeMMessage(ByVal MText As String)
        Dim TempText As String
        Dim TempIndex As Integer = 2
        Dim Index As Integer = InStr(MText, ",")
        While Index > 1 And Index < MText.Length
            MMessageList.Add(MText.Substring(TempIndex, Index - TempIndex - 1))
            TempIndex = Index
            Index = InStr(Index + 1, MText, ",")
            If TempIndex = MText.Length - 1 Then Exit While
            If Index < 1 Then Index = MText.Length - 1
        End While

        Dim MMessageBytes() As Byte = Base64toBArray(MMessageList(2))
        ' A payload shorter than its counts claim throws inside the Try and stops decoding,
        ' keeping the rooms and devices read so far. A failed Base64 decode returns Nothing, and
        ' the first byte access then throws the same way.
        Try
            Dim len As Integer = MMessageBytes(2)
            ' ReDim rooms(len) creates len + 1 slots. The extra slot stays empty, which is why
            ' decodeLMessage stops one short of rooms.Length.
            ReDim rooms((len))
            Dim nextIndex As Integer
            Dim currentIndex As Integer = 3
            For i As Integer = 0 To len - 1
                rooms(i).ID = MMessageBytes(currentIndex)
                Dim nameLength As Integer = MMessageBytes(currentIndex + 1)
                rooms(i).Name = System.Text.Encoding.UTF8.GetString(MMessageBytes, currentIndex + 2, nameLength)
                ' The 3 address bytes go into a 4-byte array so BitConverter.ToInt32 can read them
                ' with the top byte 0.
                Dim address(3) As Byte
                address(0) = MMessageBytes(currentIndex + 2 + nameLength)
                address(1) = MMessageBytes(currentIndex + 3 + nameLength)
                address(2) = MMessageBytes(currentIndex + 4 + nameLength)
                rooms(i).Address = BitConverter.ToInt32(address, 0)
                currentIndex = currentIndex + 5 + nameLength
            Next
            len = MMessageBytes(currentIndex)
            ReDim devices(len)
            nextIndex = currentIndex + 1
            currentIndex = 0

            For i As Integer = 0 To len - 1
                devices(i).Type = MMessageBytes(nextIndex)
                Dim address(3) As Byte
                address(0) = MMessageBytes(nextIndex + 1)
                address(1) = MMessageBytes(nextIndex + 2)
                address(2) = MMessageBytes(nextIndex + 3)
                devices(i).RFAd = BitConverter.ToInt32(address, 0).ToString
                devices(i).SerialNumber = System.Text.Encoding.UTF8.GetString(MMessageBytes, nextIndex + 4, 10)
                Dim nameLength As Integer = MMessageBytes(nextIndex + 14)
                devices(i).Name = System.Text.Encoding.UTF8.GetString(MMessageBytes, nextIndex + 15, nameLength)
                devices(i).RoomID = MMessageBytes(nextIndex + 15 + nameLength)
                nextIndex = nextIndex + 16 + nameLength
            Next

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Splits the C section into one string per "C:" record, then splits each record on commas and
    ''' Base64-decodes the fields after the first into readBytes for that record's slot. From those
    ''' bytes it reads the address, type, room, firmware and serial number, then by type the
    ''' temperature and valve settings and the weekly program.
    ''' </summary>
    Private Sub decodeCMessage(ByVal CText As String)
        Dim count As Integer
        Dim start As Integer
        Dim ende As Integer
        Try
            start = 1
            ende = InStr(2, CText, "C:")
            While ende > 1 And ende < CText.Length
                CMessageList.Add(CText.Substring(start - 1, ende - start - 1))
                start = ende
                ende = InStr(ende + 1, CText, "C:")
                If start = CText.Length - 1 Then Exit While
                If ende < 1 Then ende = CText.Length - 1
            End While

            ' There is one more slot than records, and that last slot never receives bytes.
            ReDim deviceBytes(CMessageList.Count)

            For index As Integer = 0 To CMessageList.Count - 1
                CText = CMessageList.Item(index)
                start = 2
                ende = InStr(CText, ",")
                While ende > 1 And ende < CText.Length
                    ' start stays 2 until the first comma, so the text before it is skipped. If a
                    ' record has several later fields, the last one's bytes win.
                    If start > 2 Then
                        CDeviceList.Add(CText.Substring(start, ende - start - 1))
                        deviceBytes(index).readBytes = Base64toBArray(CText.Substring(start, ende - start - 1))
                    End If
                    start = ende
                    ende = InStr(ende + 1, CText, ",")
                    If start = CText.Length - 1 Then Exit While
                    If ende < 1 Then ende = CText.Length - 1
                End While

            Next
            For index As Integer = 0 To deviceBytes.Length - 1
                ' At least 18 bytes are needed so the 10-byte serial number at bytes 8 to 17
                ' exists.
                If deviceBytes(index).readBytes.Length > 17 Then
                    Dim RoomID As Integer = deviceBytes(index).readBytes(0)
                    Dim RFAdBytes(3) As Byte
                    RFAdBytes(0) = deviceBytes(index).readBytes(1)
                    RFAdBytes(1) = deviceBytes(index).readBytes(2)
                    RFAdBytes(2) = deviceBytes(index).readBytes(3)
                    deviceBytes(index).RFAd = BitConverter.ToInt32(RFAdBytes, 0).ToString
                    deviceBytes(index).Type = deviceBytes(index).readBytes(4)
                    deviceBytes(index).RoomID = deviceBytes(index).readBytes(5)
                    deviceBytes(index).FW = deviceBytes(index).readBytes(6)
                    deviceBytes(index).SerialNumber = System.Text.Encoding.UTF8.GetString(deviceBytes(index).readBytes, 8, 10)

                    Select Case deviceBytes(index).Type
                        Case 1, 2
                            ' Temperatures are stored as half degrees, so a byte of 42 gives 21.0.
                            ' TempOffset is byte / 2 - 3.5, so 7 gives 0.0, and WindowOpenDuration
                            ' is the byte times 5. The weekly program runs from byte 29 to the end
                            ' for types 1 and 2, and from byte 22 for type 3.
                            deviceBytes(index).comfTemp = deviceBytes(index).readBytes(18) / 2
                            deviceBytes(index).EcoTemp = deviceBytes(index).readBytes(19) / 2
                            deviceBytes(index).MaxSetPointTemp = deviceBytes(index).readBytes(20) / 2
                            deviceBytes(index).MinSetPointTemp = deviceBytes(index).readBytes(21) / 2
                            deviceBytes(index).TempOffset = deviceBytes(index).readBytes(22) / 2 - 3.5
                            deviceBytes(index).WindowOpenTemp = deviceBytes(index).readBytes(23) / 2
                            deviceBytes(index).WindowOpenDuration = deviceBytes(index).readBytes(24) * 5
                            deviceBytes(index).Boost = deviceBytes(index).readBytes(25)
                            deviceBytes(index).Decalcification = deviceBytes(index).readBytes(26)
                            deviceBytes(index).MaxValveSetting = deviceBytes(index).readBytes(27)
                            deviceBytes(index).ValveOffset = deviceBytes(index).readBytes(28)
                            deviceBytes(index).weeklyProgramm = copyArrayBereich(29, deviceBytes(index).readBytes.Length - 1, deviceBytes(index).readBytes)
                            deviceBytes(index).weeklyProgrammDec = decodeWeeklyProgramm(deviceBytes(index).weeklyProgramm)
                        Case 3
                            deviceBytes(index).comfTemp = deviceBytes(index).readBytes(18) / 2
                            deviceBytes(index).EcoTemp = deviceBytes(index).readBytes(19) / 2
                            deviceBytes(index).MaxSetPointTemp = deviceBytes(index).readBytes(20) / 2
                            deviceBytes(index).MinSetPointTemp = deviceBytes(index).readBytes(21) / 2
                            deviceBytes(index).weeklyProgramm = copyArrayBereich(22, deviceBytes(index).readBytes.Length - 1, deviceBytes(index).readBytes)
                            deviceBytes(index).weeklyProgrammDec = decodeWeeklyProgramm(deviceBytes(index).weeklyProgramm)
                    End Select
                    ' The C record carries no name, so it is taken from the M section device with
                    ' the same serial number.
                    For i As Integer = 0 To devices.Length - 1 ' add device name -> missing in C Message
                        If deviceBytes(index).SerialNumber = devices(i).SerialNumber Then
                            deviceBytes(index).Name = devices(i).Name
                        End If
                    Next
                End If
            Next index
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Cuts the bytes into seven 26-byte day blocks, 0-25, 26-51 and so on up to 156-181, each only
    ''' if the data reaches that block's last byte. When the data ends at 181 bytes or fewer, the
    ''' last block is built from bytes 156 to 180 plus a 26th byte of 32. If even that is too short,
    ''' the block stays Nothing.
    ''' </summary>
    Private Function decodeWeeklyProgramm(ByVal weeklyProgramm As Byte()) As weeklyProgramm
        Try
            Dim thisWeek As New weeklyProgramm
            Dim lenght As Integer = weeklyProgramm.Length
            Dim Day1() As Byte = Nothing
            Dim Day2() As Byte = Nothing
            Dim Day3() As Byte = Nothing
            Dim Day4() As Byte = Nothing
            Dim Day5() As Byte = Nothing
            Dim Day6() As Byte = Nothing
            Dim Day7() As Byte = Nothing

            If lenght > 25 Then Day1 = copyArrayBereich(0, 25, weeklyProgramm)
            If lenght > 51 Then Day2 = copyArrayBereich(26, 51, weeklyProgramm)
            If lenght > 77 Then Day3 = copyArrayBereich(52, 77, weeklyProgramm)
            If lenght > 103 Then Day4 = copyArrayBereich(78, 103, weeklyProgramm)
            If lenght > 129 Then Day5 = copyArrayBereich(104, 129, weeklyProgramm)
            If lenght > 155 Then Day6 = copyArrayBereich(130, 155, weeklyProgramm)
            If lenght > 181 Then
                Day7 = copyArrayBereich(156, 181, weeklyProgramm)
            Else
                Try
                    Day7 = copyArrayBereich(156, 180, weeklyProgramm)
                    ReDim Preserve Day7(25)
                    Day7(25) = 32
                Catch

                End Try
            End If

            ' setWeek's argument order moves the first two blocks to days 5 and 6, so days(0) is
            ' built from the third block, bytes 52 to 77.
            thisWeek.setWeek(decodeDay(Day3), decodeDay(Day4), decodeDay(Day5), decodeDay(Day6), decodeDay(Day7), decodeDay(Day1), decodeDay(Day2))
            decodeWeeklyProgramm = thisWeek
        Catch ex As Exception
            ' Returning Nothing from a Structure function gives a default value, whose days array
            ' is Nothing.
            decodeWeeklyProgramm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each of the 13 byte pairs gives a switch point: the time is (second byte + bit 0 of the
    ''' first byte * 256) * 5 minutes, and the temperature is bits 1 to 6 of the first byte, halved.
    ''' The pair &amp;H2B, &amp;H48 gives (72 + 256) * 5 = 1640 minutes and 21 / 2 = 10.5. A block
    ''' shorter than 26 bytes gives all-zero arrays, and a Nothing block throws and returns a
    ''' default day with no arrays.
    ''' </summary>
    Private Function decodeDay(ByVal day As Byte()) As weeklyProgrammDay
        Dim thisDay As New weeklyProgrammDay
        Try
            Dim temperatures(13) As Double
            Dim times(13) As Integer
            Dim byte1, byte2 As Byte
            Dim tempTime As Integer
            If day.Length > 25 Then
                For i As Integer = 0 To 12
                    byte1 = day(0 + 2 * i)
                    byte2 = day(1 + 2 * i)
                    tempTime = 0

                    times(i) = (byte2 + (byte1 And 1) * 256) * 5
                    If byte1 And 2 Then tempTime = tempTime + 1
                    If byte1 And 4 Then tempTime = tempTime + 2
                    If byte1 And 8 Then tempTime = tempTime + 4
                    If byte1 And 16 Then tempTime = tempTime + 8
                    If byte1 And 32 Then tempTime = tempTime + 16
                    If byte1 And 64 Then tempTime = tempTime + 32

                    temperatures(i) = tempTime / 2.0
                Next
            End If

            thisDay.Temperatur = temperatures
            thisDay.Time = times
            decodeDay = thisDay
        Catch ex As Exception
            decodeDay = Nothing
        End Try
    End Function

    Public Structure FehlerStationType
        Public Status As Integer
        Public Anzahl As Integer
        Public fGR As Integer   'Fehler ist aufgetreten in beim Ausfuehren eines Auftrags aus diesem GR
        Public fPV As Integer
        Public fAnz As Integer     'erster fehlerhafter Auftrag in diesem GR
    End Structure

    Public Structure VerbindungType
        Public StationName As String
        Public UNIT_ID As Integer
        Public Status As Integer
    End Structure

    Public FehlerStation(256) As FehlerStationType
    Public Verbindung(255) As VerbindungType

    ''' <summary>
    ''' Reads bits 1 to 4 of the first status byte into StatusInit, Answer, ErrorBit and Valid,
    ''' ignoring bit 0 and bits 5 to 7, so &amp;H12 sets StatusInit and Valid.
    ''' </summary>
    Private Function decodeStatus1(ByVal ByteStatus1 As Byte) As Status1
        Dim myStatus1 As New Status1

        If ByteStatus1 And 2 Then
            myStatus1.StatusInit = True
        End If
        If ByteStatus1 And 4 Then
            myStatus1.Answer = True
        End If
        If ByteStatus1 And 8 Then
            myStatus1.ErrorBit = True
        End If
        If ByteStatus1 And 16 Then
            myStatus1.Valid = True
        End If
        decodeStatus1 = myStatus1
    End Function

    ''' <summary>
    ''' Bits 0 and 1 form Mode 0 to 3, bits 3 to 7 set DSTSetting, gateway, Panel, Linkstatus and
    ''' BatteryLow, and bit 2 is ignored. &amp;H41 gives Mode 1, which buildStatusMessage2 names
    ''' manual, with Linkstatus set.
    ''' </summary>
    Private Function decodeStatus2(ByVal ByteStatus2 As Byte) As Status2
        Dim MyStatus2 As New Status2
        MyStatus2.Mode = 0  ' for default, if vacation bit is set than mode is altered accordingly
        If ByteStatus2 And 1 Then
            MyStatus2.Mode += 1
        End If
        If ByteStatus2 And 2 Then
            MyStatus2.Mode += 2
        End If
        If ByteStatus2 And 8 Then
            MyStatus2.DSTSetting = True
        End If
        If ByteStatus2 And 16 Then
            MyStatus2.gateway = True
        End If
        If ByteStatus2 And 32 Then
            MyStatus2.Panel = True
        End If
        If ByteStatus2 And 64 Then
            MyStatus2.Linkstatus = True
        End If
        If ByteStatus2 And 128 Then
            MyStatus2.BatteryLow = True
        End If
        decodeStatus2 = MyStatus2
    End Function

    ''' <summary>
    ''' Decodes the Base64 after the "L:" tag into length-prefixed records and turns each into a
    ''' status record in DevicesL. It merges those into deviceBytes by RFAd, then rebuilds
    ''' thisCube.Rooms from rooms and deviceBytes so the getters see the new values.
    ''' </summary>
    Private Sub decodeLMessage(ByVal LText As String)
        Dim complete() As Byte
        Dim deviceData() As Byte

        Try
            LDeviceList.Clear()
            LText = LText.Trim()
            complete = Base64toBArray(LText.Substring(2, LText.Length - 2))
            Dim count As Integer = 0
            ' Each record is one length byte followed by that many bytes, so a length of 11 at
            ' position 0 takes bytes 1 to 11 and moves on to 12. A length that runs past the end
            ' throws, and the outer Catch then leaves deviceBytes and Rooms unchanged.
            While count < complete.Length
                Dim length As Byte = complete(count)
                deviceData = copyArrayBereich(count + 1, count + length, complete)
                LDeviceList.Add(deviceData)
                count += length + 1
            End While


            ReDim DevicesL(LDeviceList.Count)
            For i As Integer = 0 To LDeviceList.Count - 1
                ' The record length selects the fields. A 6-byte record carries the address and
                ' both status bytes. An 11-byte record adds the valve position, the set point in
                ' half degrees and the bytes at 8 and 10. A 12-byte record also carries the
                ' measured temperature in tenths, so 215 gives 21.5. Records of other lengths keep
                ' an empty entry.
                Select Case LDeviceList(i).Length
                    Case 6
                        Dim RFAdBytes1(3) As Byte
                        RFAdBytes1(0) = LDeviceList(i)(0)
                        RFAdBytes1(1) = LDeviceList(i)(1)
                        RFAdBytes1(2) = LDeviceList(i)(2)
                        DevicesL(i).RFAd = BitConverter.ToInt32(RFAdBytes1, 0).ToString
                        DevicesL(i).Status1Dec = decodeStatus1(LDeviceList(i)(4))
                        DevicesL(i).Status2Dec = decodeStatus2(LDeviceList(i)(5))
                    Case 11
                        Dim RFAdBytes2(3) As Byte
                        RFAdBytes2(0) = LDeviceList(i)(0)
                        RFAdBytes2(1) = LDeviceList(i)(1)
                        RFAdBytes2(2) = LDeviceList(i)(2)
                        DevicesL(i).RFAd = BitConverter.ToInt32(RFAdBytes2, 0).ToString
                        DevicesL(i).Status1Dec = decodeStatus1(LDeviceList(i)(4))
                        DevicesL(i).Status2Dec = decodeStatus2(LDeviceList(i)(5))
                        DevicesL(i).ValvePos = LDeviceList(i)(6)
                        DevicesL(i).TempSetPoint = LDeviceList(i)(7) / 2
                        DevicesL(i).DateUntil = LDeviceList(i)(8)
                        DevicesL(i).TimeUntil = LDeviceList(i)(10)
                    Case 12
                        Dim RFAdBytes3(3) As Byte
                        RFAdBytes3(0) = LDeviceList(i)(0)
                        RFAdBytes3(1) = LDeviceList(i)(1)
                        RFAdBytes3(2) = LDeviceList(i)(2)
                        DevicesL(i).RFAd = BitConverter.ToInt32(RFAdBytes3, 0).ToString
                        DevicesL(i).Status1Dec = decodeStatus1(LDeviceList(i)(4))
                        DevicesL(i).Status2Dec = decodeStatus2(LDeviceList(i)(5))
                        DevicesL(i).ValvePos = LDeviceList(i)(6)
                        DevicesL(i).TempSetPoint = LDeviceList(i)(7) / 2
                        DevicesL(i).DateUntil = LDeviceList(i)(8)
                        DevicesL(i).TimeUntil = LDeviceList(i)(10)
                        DevicesL(i).aktTemp = LDeviceList(i)(11) / 10
                End Select
                ' Set point and status are copied for every matching device, but the valve
                ' position only for types 1 and 2, and the measured temperature only for type 3
                ' and only when above 0, so a 0 reading keeps the previous value.
                For k As Integer = 0 To deviceBytes.Length - 1
                    If DevicesL(i).RFAd = deviceBytes(k).RFAd Then
                        deviceBytes(k).Status1Dec = DevicesL(i).Status1Dec
                        deviceBytes(k).Status2Dec = DevicesL(i).Status2Dec
                        deviceBytes(k).TempSetPoint = DevicesL(i).TempSetPoint
                        If DevicesL(i).ValvePos >= 0 Then
                            If deviceBytes(k).Type = 1 Or deviceBytes(k).Type = 2 Then
                                deviceBytes(k).ValvePos = DevicesL(i).ValvePos
                            End If
                        End If
                        If DevicesL(i).aktTemp > 0 Then
                            If deviceBytes(k).Type = 3 Then
                                deviceBytes(k).aktTemp = DevicesL(i).aktTemp
                            End If
                        End If
                    End If
                Next k
            Next i

            ' Rooms is rebuilt from fresh lists each time. The loop stops one short of
            ' rooms.Length because of the spare slot from decodeMMessage's ReDim, so 3 rooms give
            ' slots 0 to 3 and a loop over 0 to 2. If rooms is Nothing, the inner Catch leaves
            ' Rooms empty.
            thisCube.Rooms = New List(Of Room)
            Try
                For i As Integer = 0 To rooms.Length - 2
                    rooms(i).DeviceList = New List(Of Device)
                    For j As Integer = 0 To deviceBytes.Length - 1
                        If rooms(i).ID = deviceBytes(j).RoomID Then
                            rooms(i).DeviceList.Add(deviceBytes(j))
                        End If
                    Next j
                    thisCube.Rooms.Add(rooms(i))
                Next i
            Catch
            End Try

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns a copy of array from start through ende inclusive, ende - start + 1 bytes, so (29,
    ''' 211) gives 183 bytes and (5, 4) gives an empty array. An index outside array throws.
    ''' </summary>
    Private Function copyArrayBereich(ByVal start As Integer, ByVal ende As Integer, ByVal array() As Byte) As Byte()
        Dim len As Integer = ende - start + 1
        Dim tempBytes(len - 1) As Byte
        Dim index As Integer = 0
        For i As Integer = start To ende
            tempBytes(index) = array(i)
            index += 1
        Next i
        copyArrayBereich = tempBytes
    End Function

    ''' <summary>
    ''' Type codes used throughout: the getters treat 1 and 2, named here RadiatorThermostat and
    ''' RadiatorThermostatPlus, as valve devices, and 3, WallThermostat, as the device with a
    ''' measured temperature.
    ''' </summary>
    Private Function getDeviceType(ByVal deviceInt As Integer) As String
        Select Case deviceInt
            Case 0
                getDeviceType = "Cube"
            Case 1
                getDeviceType = "RadiatorThermostat"
            Case 2
                getDeviceType = "RadiatorThermostatPlus"
            Case 3
                getDeviceType = "WallThermostat"
            Case 4
                getDeviceType = "ShutterContact"
            Case 5
                getDeviceType = "EcoButton"
            Case Else
                getDeviceType = ""
        End Select
    End Function

    ''' <summary>
    ''' One connection per instance: connectToCube sets both fields, resetVars closes and clears
    ''' them, and every send and receive goes through NetworkStream.
    ''' </summary>
    Dim TCPClient As TcpClient
    Dim NetworkStream As NetworkStream
    Dim IP As String
    Dim Port As Integer
    ''' <summary>
    ''' Failures are swallowed. NetworkStream then stays unset, and its first use throws inside
    ''' GoforGold's Try, which reports through DRANETRA_Fehler.
    ''' </summary>
    Private Sub connectToCube(ByVal cubeIp As String, ByVal cubePort As Integer)
        Try
            TCPClient = New TcpClient()
            TCPClient.Connect(cubeIp, cubePort)
            If TCPClient.Client.Connected Then
                NetworkStream = TCPClient.GetStream()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decodes Base64 after dropping characters outside the 64-character alphabet, including '='
    ''' and line ends, then pads with '=' to a multiple of four. A remainder of 1 cannot be valid,
    ''' so FromBase64String throws and the function returns Nothing, as it does for any other
    ''' failure.
    ''' </summary>
    Private Function Base64toBArray(ByVal base64str As String) As Byte()
        Try
            Dim astring As String = base64str ' Returnwert setzen
            Dim codewert As String
            Dim ndesCodewert As Long
            Dim i As Long
            Dim stelle As Integer
            Dim lw As Long
            Dim Buffer() As Byte ' ================> Byte() !!

            lw = Len(astring)               ' Länge feststellen

            ' The For bound is fixed when the loop starts. After removals, Mid returns "" for
            ' positions past the new end, and InStr with an empty search string returns 1, so
            ' those positions are not treated as invalid.
            For i = 1 To lw

                stelle = i

                'Zeichen in der entsprechenden Position der Variable Codewert zuweisen
                'zuerst Kenntnis der Stringfunktionen notwendig
                codewert = Mid(astring, stelle, 1)

                'und schon gehts los mit der DeCodierung (ein Buchstabe oder Ziffer nach dem anderen)
                If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", codewert) = False Then
                    'Wenn das Zeichen nicht zugelassen ist wird es entfernt
                    astring = Replace(astring, codewert, "")
                    lw = Len(astring)
                End If

                'Zeichen nach Decodierung Raus
            Next
            Select Case astring.Length Mod 4
                Case 0
                    'ok
                    astring = astring
                Case 1
                    astring = astring & "==="
                    'ungültig
                Case 2
                    astring = astring & "=="
                Case 3
                    astring = astring & "="
            End Select
            astring.Trim()
            Buffer = Convert.FromBase64String(astring)
            Base64toBArray = Buffer
        Catch ex As Exception
            Base64toBArray = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks for fresh status with "l:" and a line end, waits 500 ms and reads up to 4097 bytes of
    ''' whatever has arrived. A reply that comes later stays in the stream for the next read. With
    ''' no data, nbytes stays 0 and the previous status is kept.
    ''' </summary>
    Private Sub refreshLMessage()

        Dim RequestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes("l:" + vbCrLf)
        NetworkStream.Write(RequestBytes, 0, RequestBytes.Length)
        NetworkStream.Flush()
        Thread.Sleep(500)

        Dim ReceiveBytes As Byte() = New Byte(4096) {}
        Dim nbytes As Integer
        If NetworkStream.DataAvailable Then
            nbytes = NetworkStream.Read(ReceiveBytes, 0, ReceiveBytes.Length)
        End If
        ' copyArrayBereich's end is inclusive, so 100 bytes read give lost 1 and copy bytes 0 to
        ' 99.
        Dim lost As Integer = nbytes Mod 3
        Dim Lbytes As Byte() = copyArrayBereich(0, nbytes - lost, ReceiveBytes)
        Dim LContent As String = System.Text.Encoding.UTF8.GetString(Lbytes, 0, Lbytes.Length)


        ' Replies of fewer than six bytes are not decoded.
        If nbytes > 5 Then
            decodeLMessage(LContent)
        End If
    End Sub


    ''' <summary>
    ''' Builds the Base64 payload of an "s:" command for modes 0 and 1: six fixed bytes, the three
    ''' address bytes from RFAd, the room number and the encoded temperature. For any other mode it
    ''' returns "", so setTemp sends a bare "s:" line.
    ''' </summary>
    Private Function getCommandString(ByVal temperatur As Single, ByVal mode As Byte, ByVal RFAd As Integer, ByVal roomNR As Byte) As String
        Dim result As String = ""
        ' BitConverter gives RFAd's bytes in the order decodeCMessage packed them, so bytes 0 to 2
        ' are the original address bytes.
        Dim RFAdBytes() As Byte = BitConverter.GetBytes(RFAd)

        Dim tempInt As Integer = encodeTemperatur(temperatur, mode)
        Dim commandArray() As Byte
        'Manuell/Auto
        If mode = 0 Or mode = 1 Then
            ReDim commandArray(10)
            commandArray(0) = &H00
            commandArray(1) = &H04
            commandArray(2) = &H40
            commandArray(3) = &H0
            commandArray(4) = &H0
            commandArray(5) = &H0
            commandArray(6) = RFAdBytes(0)
            commandArray(7) = RFAdBytes(1)
            commandArray(8) = RFAdBytes(2)
            commandArray(9) = roomNR
            commandArray(10) = tempInt
            result = System.Convert.ToBase64String(commandArray)
        End If
        If mode = 2 Then 'vacation ??
        End If
        getCommandString = result
    End Function

    ''' <summary>
    ''' Sends the command, waits 750 ms and reads any reply. Nothing is sent while the socket is not
    ''' connected, and GoforGold still confirms the order. The cached set point and mode in thisCube
    ''' stay as they were until the next L refresh.
    ''' </summary>
    Private Sub setTemp(ByVal temperatur As Single, ByVal mode As Byte, ByVal RFAd As Integer, ByVal roomNR As Byte)
        If TCPClient.Client.Connected Then
            ' roomNR is the zero-based list position from DeviceNumber, so the room at position 0
            ' goes out as 1.
            roomNR = roomNR + 1
            Dim steueranweisung As String = "s:" + getCommandString(temperatur, mode, RFAd, roomNR) + vbCrLf
            Dim steueranweisungsBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(steueranweisung)
            Dim modifiedSteueranweisungsBytes As Byte()
            modifiedSteueranweisungsBytes = copyArrayBereich(0, steueranweisungsBytes.Length - 1, steueranweisungsBytes)
            ReDim Preserve modifiedSteueranweisungsBytes(12)
            modifiedSteueranweisungsBytes(11) = 13
            modifiedSteueranweisungsBytes(12) = 10


            NetworkStream.Write(steueranweisungsBytes, 0, steueranweisungsBytes.Length)
            NetworkStream.Flush()
            Thread.Sleep(750)

            Dim ReceiveBytes As Byte() = New Byte(4096) {}
            Dim nbytes As Integer
            If NetworkStream.DataAvailable Then
                nbytes = NetworkStream.Read(ReceiveBytes, 0, ReceiveBytes.Length)
            End If
            If nbytes > 0 Then
                Dim Contents As String = System.Text.Encoding.ASCII.GetString(ReceiveBytes, 0, nbytes)
                Dim ind As Integer = Contents.IndexOf("S:")
                ' The string "&H" plus the two hex digits after "S:" converts to Integer through
                ' VB's hex notation, so "S:1A" gives 26.
                DutyCycle = "&H" + Contents.Substring(ind + 2, 2)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Packs the doubled temperature into bits 0 to 5 and the mode's two low bits into bits 6 and
    ''' 7, so only 0 to 31.5 in half-degree steps fits. 21.5 in mode 1 gives 43 + 64 = 107, and the
    ''' doubling rounds half to even when converted to Integer.
    ''' </summary>
    Private Function encodeTemperatur(ByVal Temperatur As Single, ByVal mode As Byte) As Integer
        Dim tempSingle As Integer = Temperatur * 2
        Dim tempTime As Integer = 0
        If tempSingle And 1 Then tempTime = tempTime + 1
        If tempSingle And 2 Then tempTime = tempTime + 2
        If tempSingle And 4 Then tempTime = tempTime + 4
        If tempSingle And 8 Then tempTime = tempTime + 8
        If tempSingle And 16 Then tempTime = tempTime + 16
        If tempSingle And 32 Then tempTime = tempTime + 32
        If mode And 1 Then tempTime = tempTime + 64
        If mode And 2 Then tempTime = tempTime + 128
        encodeTemperatur = tempTime
    End Function

    ''' <summary>
    ''' Packs year bits 0 to 6 and month bit 0 into the first byte, and day bits 0 to 4 plus month
    ''' bits 1 to 3 into the second. The third byte stays 0. Year 5, month 3 and day 9 give 5 + 128
    ''' = 133 and 9 + 32 = 41.
    ''' </summary>
    Private Function encodeDate(ByVal Year As Byte, ByVal month As Byte, ByVal day As Byte) As Byte()
        Dim ByteArray(2) As Byte
        If Year And 1 Then ByteArray(0) += 1
        If Year And 2 Then ByteArray(0) += 2
        If Year And 4 Then ByteArray(0) += 4
        If Year And 8 Then ByteArray(0) += 8
        If Year And 16 Then ByteArray(0) += 16
        If Year And 32 Then ByteArray(0) += 32
        If Year And 64 Then ByteArray(0) += 64
        If month And 1 Then ByteArray(0) += 128
        If day And 1 Then ByteArray(1) += 1
        If day And 2 Then ByteArray(1) += 2
        If day And 4 Then ByteArray(1) += 4
        If day And 8 Then ByteArray(1) += 8
        If day And 16 Then ByteArray(1) += 16
        If month And 2 Then ByteArray(1) += 32
        If month And 4 Then ByteArray(1) += 64
        If month And 8 Then ByteArray(1) += 128
        encodeDate = ByteArray
    End Function

    ''' <summary>
    ''' Header values from the H section plus the room list. As a Structure held in the thisCube
    ''' field, its fields are updated in place.
    ''' </summary>
    Private Structure Cube
        Dim IP As String
        Dim SN As String
        Dim RF As String
        Dim FW As String
        Dim ConID As String
        Dim MemSlots As String
        Dim dateCube As String
        Dim timeCube As String
        Dim clockSet As String
        Dim Rooms As List(Of Room)
    End Structure

    Private Structure Room
        Dim ID As Integer
        Dim Address As Integer
        Dim Name As String
        Dim DeviceList As List(Of Device)
    End Structure

    ''' <summary>
    ''' One device record: the comfort temperature through ValveOffset and the weekly program come
    ''' from the C section, Status1Dec through aktTemp from the L section, and Name from the M
    ''' section.
    ''' </summary>
    Private Structure Device
        Dim Type As Integer
        Dim RFAd As String
        Dim SerialNumber As String
        Dim Name As String
        Dim RoomID As Integer
        Dim FW As Integer
        Dim readBytes As Byte()
        Dim comfTemp As Double
        Dim EcoTemp As Double
        Dim MaxSetPointTemp As Double
        Dim MinSetPointTemp As Double
        Dim TempOffset As Double
        Dim WindowOpenTemp As Double
        Dim WindowOpenDuration As Integer
        Dim Boost As Integer
        Dim Decalcification As Integer
        Dim MaxValveSetting As Integer
        Dim ValveOffset As Integer
        Dim weeklyProgramm As Byte()
        Dim weeklyProgrammDec As weeklyProgramm
        Dim Status1 As Integer
        Dim Status1Dec As Status1
        Dim Status2 As Integer
        Dim Status2Dec As Status2
        Dim ValvePos As Integer
        Dim TempSetPoint As Double
        Dim DateUntil As Integer
        Dim TimeUntil As Integer
        Dim aktTemp As Single
    End Structure

    Private Structure Status1
        Dim Valid As Boolean
        Dim ErrorBit As Boolean
        Dim Answer As Boolean
        Dim StatusInit As Boolean
    End Structure

    Private Structure Status2
        Dim BatteryLow As Boolean
        Dim Linkstatus As Boolean
        Dim Panel As Boolean
        Dim gateway As Boolean
        Dim DSTSetting As Boolean
        Dim Mode As Byte
    End Structure

    ''' <summary>
    ''' ReDim days(7) gives eight slots. setWeek fills 0 to 6, and slot 7 stays a default day.
    ''' </summary>
    Private Structure weeklyProgramm
        Dim days() As weeklyProgrammDay
        Public Sub setWeek(ByVal day1 As weeklyProgrammDay, ByVal day2 As weeklyProgrammDay, ByVal day3 As weeklyProgrammDay, ByVal day4 As weeklyProgrammDay, ByVal day5 As weeklyProgrammDay, ByVal day6 As weeklyProgrammDay, ByVal day7 As weeklyProgrammDay)
            ReDim days(7)
            days(0) = day1
            days(1) = day2
            days(2) = day3
            days(3) = day4
            days(4) = day5
            days(5) = day6
            days(6) = day7
        End Sub
        Public Sub setDayinWeek(ByVal dayNr As Integer, ByVal day As weeklyProgrammDay)
            days(dayNr) = day
        End Sub
    End Structure

    ''' <summary>
    ''' Temperatur and Time are parallel 14-slot arrays from decodeDay, with the 13 switch points at
    ''' 0 to 12. Time is in minutes, Temperatur in degrees.
    ''' </summary>
    Private Structure weeklyProgrammDay
        Dim Temperatur() As Double
        Dim Time() As Integer
        Public Sub setDay(ByVal TempArray() As Double, ByVal TimeArray() As Integer)
            Temperatur = TempArray
            Time = TimeArray
        End Sub
    End Structure


End Class
