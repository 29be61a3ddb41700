' Translates host jobs, which arrive as arrays of 16-bit words, into HTTP/1.1 requests sent over
' one raw TCP socket to a lighting controller's REST interface under /rest/api/v1, and writes the
' answers back into a 301-word register image. DRANETRA_INIT records the channel, the debug switch
' and a decimal-separator flag. DRANETRA_Auftrag copies the job words into gAuftrag and MyArray
' and then runs GoforGold on the caller's thread. GoforGold connects on the first job and splits
' the global name into a type and an element id. It then either reads a device (GET, parsed by
' substring search into Device structures and mapped into MyArray from word 30) or writes
' (POST/PUT), and it keeps per-element fading times in fadingDictionary between jobs. Results
' reach the host through HostCallBack as DRANETRA_AuftragFertig or DRANETRA_Fehler, so the
' callback must be assigned before INIT and before the first job.
Imports DRANETRA_94
Imports System.Collections.Generic
Imports System.Text
Imports System.Net.Sockets

Namespace Global.DRANETRA94
''' <summary>
''' Driver object for the host interface. The host calls DRANETRA_INIT once and then DRANETRA_Auftrag for each
''' job, and results come back through HostCallBack. The TCP connection, the register buffer and the
''' fading times all live in this instance.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

#Region "DRANETRA Type Properties"
    ''' <summary>
    ''' Host callback behind HostCallBack. GoforGold, Connect and Command report through it, each
    ''' time passing the channel number, a text, a code and MyArray.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Register image of the current job. DRANETRA_Auftrag copies the host's job words into it from
    ''' index 0. Reads put their results from index 30 on, and writes take the values to send from
    ''' index 30 on. Bounds 0 to 300 give 301 words, so a host array with more than 301 elements
    ''' makes the copy loop throw. The same array is handed back in every callback.
    ''' </summary>
    Private MyArray(300) As Short
    Private incoming(300) As Short
    ''' <summary>
    ''' Number of the job in progress. It is echoed in each DRANETRA_AuftragFertig so the host can
    ''' match the answer to its request.
    ''' </summary>
    Private m_AuftragNR As Int16
    ''' <summary>
    ''' Constant text that DRANETRA_Version hands to the host unchanged.
    ''' </summary>
    Private Const Version As String = "Zumtobel LMS REST v1.0.1"
    ''' <summary>
    ''' Channel number stored by DRANETRA_INIT. It is the first argument of every callback this
    ''' class makes.
    ''' </summary>
    Private m_KanalNR As Int16
    Public initDone As Boolean = False 'Treiber Init
    Private Fehlertoleranz As Short
#End Region

    ''' <summary>
    ''' This must be assigned before DRANETRA_INIT when the debug bit is set, and before the first job.
    ''' Every report goes through it without a check for Nothing.
    ''' </summary>
    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the fixed Version constant; the result does not depend on INIT or on any job having
    ''' run.
    ''' </summary>
    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
    ''' <summary>
    ''' Virtueller Treiber: 
    ''' Init-Routine ist bei Laden des Treibers durch den Host aufzurufen!!
    ''' </summary>
    ''' <param name="KanalNR"></param>
    ''' <param name="iVKKInit"></param>
    ''' <remarks></remarks>
    Public Sub DRANETRA_INIT(ByVal KanalNR As System.Int16, ByRef iVKKInit() As System.Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        ' Kept for the whole lifetime of the instance and passed as the channel in every later
        ' DRANETRA_Fehler and DRANETRA_AuftragFertig call.
        m_KanalNR = KanalNR

        ' Bit 0 of init word 19 switches on debug messages, which reach the host through
        ' DRANETRA_Fehler with code 0.
        If (iVKKInit(19) And &H1) > 0 Then
            ' The flag is only ever switched on here; a clear bit leaves DebugMode as it was. Each
            ' job then sets it again from its own word 29.
            DebugMode = True
        End If

        ' The init array is passed ByRef, so the host sees word 9 as zero after this call.
        iVKKInit(9) = 0

        ' Both flags start cleared, so the first job does not find them left over from an earlier
        ' instance state.
        IsRunning = False
        BinNochDran = False

        ' This report is made only in debug mode, and then HostCallBack must already be set
        ' because m_DRANETRA_Status is used without a check. Code 0 marks the report as
        ' information rather than an error.
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)

        ' Stored as init word 4 plus one, so a setting of 2 gives 3.
        Fehlertoleranz = iVKKInit(4) + 1

        ' CDbl converts using the current culture. Where the dot is the decimal separator, "3.14"
        ' comes back as 3.14 and Punkt becomes True. In a culture with another decimal separator
        ' it does not come back as 3.14, so Punkt is False. FillDeviceStructure later swaps dots
        ' and commas in decimal texts so that they match this culture before converting them.
        Dim test As String = "3.14"
        Dim testzahl = 3.14
        If CDbl(test) = testzahl Then
            Punkt = True
        Else
            Punkt = False
        End If
    End Sub

    ''' <summary>
    ''' Windows Forms timer whose Enabled flag is the first half of the gate in DRANETRA_Auftrag; a
    ''' job is accepted only while this timer is off.
    ''' </summary>
    Dim Timer1 As New System.Windows.Forms.Timer
#Region "Schnittstelle Timer Variablen"

    Dim z1 As Integer
    ''' <summary>
    ''' Second half of the one-job gate: DRANETRA_Auftrag accepts a job only while this is the empty
    ''' string, and the Finally block in GoforGold sets it back to empty on every exit.
    ''' </summary>
    Dim Ergebnis As String
    ''' <summary>
    ''' Value of Environment.TickCount, in milliseconds, taken when a job is accepted.
    ''' </summary>
    Dim Zeit0 As Long
    Dim Zeit1 As Long
    Dim Zeit2 As Long
    Dim Zeit3 As Long
    Dim Zeile As Int16
    Dim Counter As Integer = 0
#End Region

#Region "DRANETRA Variablen"
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
#End Region

    ''' <summary>
    ''' Starten des Auftrages: Ergebis kommt im Callback DRANETRA_Status (iDRANETRA_Status)
    ''' Es ist mit Timer->Enabled zu kontrollieren ob der Zugriff auf den Server bereits benutzt wird; wenn ja Auftrag ablehnen!
    ''' </summary>
    ''' <param name="AuftragNR"></param>
    ''' <param name="iVKKDat"></param>
    ''' <remarks>In welcher Reihenfolge die Aufträge am KomServer bearbeitet werden ist abhängig von der Treiber- bzw. Filterprogrammierung!</remarks>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As System.Int16, ByRef iVKKDat() As System.Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' When the gate is closed the job is dropped silently: no callback is made and GoforGold
        ' does not run. GoforGold runs synchronously and clears Ergebnis in its Finally block, so
        ' the gate is open again by the time an accepted job returns from this method.
        If Timer1.Enabled = False And (Ergebnis = "") Then 'Damit nur ein Auftrag zur selben Zeit bearbeitet wird, abweisen wird sonst vom Host z.B. durch Wiederholung (DRANETRA_Einstellungen; Softwarefehler-Toleranz) übernommen
            ' Kept only for the callbacks; GoforGold reads the rest of the job from gAuftrag and
            ' MyArray.
            m_AuftragNR = AuftragNR

            ' Job words as read here: 22 station, 13 GR, 14 PV, 15 variable type (selects the
            ' conversion in checkDataTypeWriteToArray), 23 data area (selects the capability), 24
            ' offset, 25 count, and 1 job type. Any field from an earlier job is overwritten,
            ' because there is only one gAuftrag.
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            ' Trimmed because this text becomes the IP address on the first connect and the Host
            ' header of every request. The topic and global names are stored untrimmed, and
            ' GoforGold trims the pieces of the global name itself.
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            ' GoforGold takes the read path for type 2 and the write path for type 3; any other
            ' value reaches neither path, so no job callback is made.
            gAuftrag.Auftragstyp = iVKKDat(1)

            ' Copies every host word, including the values from index 30 on that a write job
            ' sends. A read job therefore starts with the host's own words in MyArray, and any
            ' position the read does not fill is returned to the host unchanged.
            For i As Short = 0 To UBound(iVKKDat)
                MyArray(i) = iVKKDat(i)
            Next
            ' Bit 0 of word 29 sets debug output per job and overrides the setting from DRANETRA_INIT.
            If (iVKKDat(29) And &H1) > 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            Zeit0 = Environment.TickCount
            ' Runs on the caller's thread. Any callback for this job is made before
            ' DRANETRA_Auftrag returns.
            GoforGold()
        End If
        ' Cleared for accepted and rejected jobs alike.
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Abmelden Treiber
    ''' </summary>
    ''' <param name="iVKKInit"></param>
    ''' <remarks></remarks>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As System.Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        ' Nothing is released here. The TCP connection, the stream and the stored fading times
        ' stay in the instance.
        Try
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Values read from one device object of a GET answer. FillDeviceStructure fills only the keys
    ''' it finds, so every other field stays Nothing for strings and 0 or False for numbers and
    ''' flags. Because this is a value type, it is filled in place through the array element in
    ''' DeserializeJSONDevice.
    ''' </summary>
    Private Structure Device
        Dim ID As String
        Dim aggregateID As String
        Dim type As String
        Dim subtype As String
        Dim address As String
        Dim state As String
        Dim name As String
        Dim parentDevice As String
        Dim childDevices As String
        Dim parentZone As String
        'Capabilities
        Dim stateCapability As String
        Dim sceneCapability As String
        Dim sceneNr As Int32
        Dim lightingCapability As String
        ''' <summary>
        ''' Filled from text by implicit conversion in the current culture, after the Punkt swap has
        ''' made the decimal separator match that culture.
        ''' </summary>
        Dim intensity As Single
        Dim tuneableWhiteCapability As String
        Dim temperature As Int32
        ''' <summary>
        ''' Holds the text of the color object after parsing, or Nothing when the device has no RGB
        ''' capability; the area-12 array filling tests exactly that.
        ''' </summary>
        Dim rgb As String
        Dim red As Int32
        Dim green As Int32
        Dim blue As Int32
        Dim motorCapability As String
        Dim motorCommand As String
        Dim motorPosition As Int32
        Dim tiltCapability As String
        Dim tiltCommand As String
        Dim tiltPosition As Int32
        Dim windVelocity As Single
        Dim windDirection As Int32
        Dim precipitation As Boolean
        Dim SensorTemperatur As Single
        Dim SensorTemperaturMeasured As Single
        Dim SensorBrightness As Integer
        Dim SensorBrightnessCalibrated As Integer
        Dim SensorPresence As Boolean
        Dim SensorHumidity As Single
        Dim SensorHumidityMeasured As Single
        Dim SensorVOC As Integer
        Dim SensorCO2 As Integer
        Dim SensorAirPressure As Single
        Dim SensorNoise As Integer
        Dim TriggeredSceneNr As Int32
        Dim illuminanceNorthVertical As Integer
        Dim illuminanceNorthHorizontal As Integer
        Dim illuminanceSouthVertical As Integer
        Dim illuminanceSouthHorizontal As Integer
        Dim illuminanceEastVertical As Integer
        Dim illuminanceEastHorizontal As Integer
        Dim illuminanceWestVertical As Integer
        Dim illuminanceWestHorizontal As Integer
        Dim illuminanceTotal As Integer
        Dim illuminanceDirect As Integer
        Dim illuminanceDiffuse As Integer
        Dim illuminanceGlare As Integer
        ''' <summary>
        ''' Füllt die Device-Struktur mit den seriell gesendeten JSON-Daten
        ''' </summary>
        ''' <param name="JSONString"></param>
        ''' <remarks></remarks>
        Public Sub FillDeviceStructure(JSONString As String, Punkt As Boolean)
            Dim checker As String = ""
            Dim pos As Int32 = 0
            Dim lastPos As Int32 = 0
            Dim i As Int32 = 0
            Try
                Try
                    'ID
                    checker = """id"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            ' The start skips the key and the value's opening quote, and the
                            ' length stops before the closing quote. Example: in
                            ' {"id":"abc","type"... the key starts at 1 and has length 5, and the
                            ' quote-comma is at 10. That gives Substring(7, 10-1-5-1 = 3), which
                            ' is "abc".
                            ID = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 1
                Try
                    'AggregateID
                    checker = """aggregateId"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            aggregateID = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 2
                Try
                    'type
                    checker = """type"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            type = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 3
                Try
                    'SubType
                    checker = """subType"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            subtype = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 4
                Try
                    'Address
                    checker = """address"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            address = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 5
                Try
                    'State
                    checker = """state"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            state = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 6
                Try
                    'Name
                    checker = """name"":"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            name = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 7
                Try
                    'parentDevice
                    checker = """parentDevice"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""}," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            parentDevice = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 8
                Try
                    'childDevices
                    checker = """childDevices"":["
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""]," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            childDevices = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 9
                Try
                    'parentZone
                    checker = """parentZone"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""}," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            parentZone = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 10
                Try
                    'stateCapability
                    checker = """stateCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""}," & "", pos)
                        If (pos > -1 And lastPos > -1) Then
                            stateCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                        End If
                    End If
                Catch
                End Try
                i = 11
                Try
                    'sceneCapability
                    checker = """sceneCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("""}," & "", pos)
                        i = 12
                        If (pos > -1 And lastPos > -1) Then
                            sceneCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                            ' Searched over the whole object and cut at the next ,"name. For
                            ' example, "currentScene":{"number":5,"name":... gives "5", which CInt
                            ' turns into 5. If this part fails, sceneCapability stays set and
                            ' sceneNr keeps its default of 0.
                            checker = "currentScene"":{""number"":"
                            pos = JSONString.IndexOf(checker)
                            lastPos = JSONString.IndexOf("," & """name", pos)
                            If (pos > -1 And lastPos > -1) Then
                                sceneNr = CInt(JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If

                Catch
                End Try

                i = 13
                Try
                    'lightingCapability
                    checker = """lightingCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        ' A capability closes with "}," unless it is the last member of the
                        ' object, in which case the fallback "}}" marks its end.
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 14
                        If (pos > -1 And lastPos > -1) Then
                            lightingCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                            'Parse intensity
                            checker = "intensity"":"
                            pos = JSONString.IndexOf(checker)
                            lastPos = JSONString.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    ' The value runs from after intensity": to the next closing
                                    ' brace. With Punkt False, "42.5" becomes "42,5" so that a
                                    ' comma-decimal culture converts it to 42.5. With Punkt True,
                                    ' any comma is turned into a dot instead.
                                    intensity = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    intensity = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If

                            End If
                        End If
                    End If
                Catch
                End Try

                i = 15
                Try
                    'tuneableWhitecapability
                    checker = """tuneableWhiteCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            tuneableWhiteCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                            'Parse temperature
                            checker = "temperature"":"
                            pos = JSONString.IndexOf(checker)
                            lastPos = JSONString.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                temperature = CInt(JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                        End If
                    End If
                Catch
                End Try
                i = 17
                Try
                    'rgbLightingCapability
                    checker = """rgbLightingCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 18
                        If (pos > -1 And lastPos > -1) Then
                            ' Narrows in two steps. First the capability text is cut down to the
                            ' color object, up to its closing brace or the end of the text. Then
                            ' red and green each end at the next comma, and blue runs to the end.
                            ' For example, {"red":255,"green":10,"blue":0 gives 255, 10 and 0.
                            rgb = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                            checker = "color"":"
                            'parse RGB
                            pos = rgb.IndexOf(checker)
                            If pos > -1 Then
                                lastPos = rgb.IndexOf("}", pos + checker.Length)
                                i = 19
                                If lastPos = -1 Then lastPos = rgb.Length
                                If (pos > -1 And lastPos > -1) Then
                                    i = 20
                                    rgb = rgb.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                                    'parse R
                                    checker = "red"":"
                                    pos = rgb.IndexOf(checker)
                                    lastPos = rgb.IndexOf("," & "", pos + checker.Length)
                                    If (pos > -1 And lastPos > -1) Then
                                        red = CInt(rgb.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                                    End If

                                    'parse G
                                    i = 21
                                    checker = "green"":"
                                    pos = rgb.IndexOf(checker)
                                    lastPos = rgb.IndexOf("," & "", pos + checker.Length)
                                    If (pos > -1 And lastPos > -1) Then
                                        green = CInt(rgb.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                                    End If

                                    'parse B
                                    i = 22
                                    checker = "blue"":"
                                    pos = rgb.IndexOf(checker)
                                    lastPos = rgb.Length
                                    If (pos > -1 And lastPos > -1) Then
                                        blue = CInt(rgb.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                                    End If
                                    i = 23
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    'motorCapability
                    checker = """motorCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 24
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 25
                            ' Unlike the earlier nested keys, no +1 is added, so the text starts
                            ' right after the opening brace. The command is a quoted string ending
                            ' at a quote-comma, and the position is a number ending at the next
                            ' closing brace.
                            motorCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'command
                            checker = "command"":"""
                            pos = motorCapability.IndexOf(checker)
                            lastPos = motorCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                motorCommand = motorCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            End If

                            'position
                            checker = "position"":"
                            pos = motorCapability.IndexOf(checker)
                            lastPos = motorCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                motorPosition = CInt(motorCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If


                        End If
                    End If
                Catch
                End Try

                Try
                    'tiltCapability
                    checker = """tiltCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 26
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 27
                            tiltCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'command
                            checker = "command"":"""
                            pos = tiltCapability.IndexOf(checker)
                            lastPos = tiltCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                tiltCommand = tiltCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            End If

                            'position
                            checker = "position"":"
                            pos = tiltCapability.IndexOf(checker)
                            lastPos = tiltCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                tiltPosition = CInt(tiltCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If


                        End If
                    End If
                Catch
                End Try

                '++++++++++++++++++++++++++++++++++++++++++++++++++
                Try
                    'humidityCapability
                    checker = """humidityCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 26
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 27
                            Dim humidityCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'property humidity
                            checker = "humidity"":"""
                            pos = humidityCapability.IndexOf(checker)
                            lastPos = humidityCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    SensorHumidity = humidityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    SensorHumidity = humidityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If
                            End If

                            'property measuredHumidity
                            checker = "measuredHumidity"":"
                            pos = humidityCapability.IndexOf(checker)
                            lastPos = humidityCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    SensorHumidityMeasured = humidityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    SensorHumidityMeasured = humidityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If

                            End If

                        End If
                    End If
                Catch
                End Try

                Try
                    'temperatureCapability
                    checker = """temperatureCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 26
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 27
                            Dim temperatureCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'property temperature
                            checker = "temperature"":"""
                            pos = temperatureCapability.IndexOf(checker)
                            lastPos = temperatureCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    SensorTemperatur = temperatureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    SensorTemperatur = temperatureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If

                            End If

                            'property measuredTemperature
                            checker = "measuredTemperature"":"
                            pos = temperatureCapability.IndexOf(checker)
                            lastPos = temperatureCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    SensorTemperaturMeasured = temperatureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    SensorTemperaturMeasured = temperatureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try

                Try
                    'windVelocityCapability
                    checker = """windVelocityCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            ' Start is one character later but the length is not reduced, so the
                            ' cut ends one character further on and includes the closing brace at
                            ' lastPos. The inner search then uses that brace as the value's end.
                            ' VOC, CO2, air pressure, noise, presence and operating scene are cut
                            ' the same way.
                            Dim windVelocityCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            checker = "windVelocity"":"
                            'Parse velocity
                            pos = windVelocityCapability.IndexOf(checker)
                            lastPos = windVelocityCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    windVelocity = windVelocityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    windVelocity = windVelocityCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If

                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    'windDirectionCapability
                    checker = """windDirectionCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim windDirectionCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse Direction
                            checker = "windDirection"":"
                            pos = windDirectionCapability.IndexOf(checker)
                            lastPos = windDirectionCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                windDirection = CInt(windDirectionCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try
                '********************************************
                Try
                    'vocCapability
                    checker = """vocCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim vocCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse VOC
                            checker = "voc"":"
                            pos = vocCapability.IndexOf(checker)
                            lastPos = vocCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                SensorVOC = CInt(vocCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try

                Try
                    'co2Capability
                    checker = """co2Capability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim co2Capability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse CO2
                            checker = "co2"":"
                            pos = co2Capability.IndexOf(checker)
                            lastPos = co2Capability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                SensorCO2 = CInt(co2Capability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try

                Try
                    'airPressureCapability
                    checker = """airPressureCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim airPressureCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse pressure
                            checker = "pressure"":"
                            pos = airPressureCapability.IndexOf(checker)
                            lastPos = airPressureCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                If Punkt Then
                                    SensorAirPressure = airPressureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(",", ".")
                                Else
                                    SensorAirPressure = airPressureCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length).Replace(".", ",")
                                End If

                            End If
                        End If
                    End If
                Catch
                End Try

                Try
                    'noiseCapability
                    checker = """noiseCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim noiseCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse noise
                            checker = "noise"":"
                            pos = noiseCapability.IndexOf(checker)
                            lastPos = noiseCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                SensorNoise = CInt(noiseCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try
                Try
                    'presenceCapability
                    checker = """presenceCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim presenceCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse presence
                            checker = "presence"":"
                            pos = presenceCapability.IndexOf(checker)
                            lastPos = presenceCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                ' CBool accepts the JSON words true and false as text, so the raw
                                ' value converts directly to the flag.
                                SensorPresence = CBool(presenceCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try

                '+++++++++++++++++++++++++++++++++++++++++++++++++
                Try
                    'brightnessCapability
                    checker = """brightnessCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 26
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 27
                            Dim brightnessCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'property brightness
                            checker = "brightness"":"""
                            pos = brightnessCapability.IndexOf(checker)
                            lastPos = brightnessCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                ' The brightness value is expected in quotes and ends at a
                                ' quote-comma. The calibrated value is unquoted and ends at the
                                ' closing brace. A non-numeric text makes CInt throw, which leaves
                                ' both fields at 0 if it happens on the first one.
                                SensorBrightness = CInt(brightnessCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                            'property calibratedBrightness
                            checker = "calibratedBrightness"":"
                            pos = brightnessCapability.IndexOf(checker)
                            lastPos = brightnessCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                SensorBrightnessCalibrated = CInt(brightnessCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    'operatingSceneCapability
                    checker = """operatingSceneCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        i = 16
                        If (pos > -1 And lastPos > -1) Then
                            Dim operatingSceneCapability = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length)
                            'Parse scene number
                            checker = "number"":"
                            pos = operatingSceneCapability.IndexOf(checker)
                            lastPos = operatingSceneCapability.IndexOf("," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                ' The scene number ends at the next comma after number":, so it
                                ' assumes another member follows it inside the object.
                                TriggeredSceneNr = CInt(operatingSceneCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try

                Try
                    'skyscannerCapability
                    checker = """skyscannerCapability"":{"
                    pos = JSONString.IndexOf(checker)
                    i = 26
                    If pos > -1 Then
                        lastPos = JSONString.IndexOf("}," & "", pos)
                        If (lastPos = -1) Then lastPos = JSONString.IndexOf("}}", pos)
                        If (pos > -1 And lastPos > -1) Then
                            i = 27
                            Dim skyscannerCapability = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                            'property illuminanceNorthVertical
                            checker = "illuminanceNorthVertical"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                ' Each illuminance value except the last is expected in quotes,
                                ' ending at a quote-comma. The glare value is unquoted and ends at
                                ' the closing brace. A failure in any one of them stops the
                                ' remaining ones, because they share this single Try.
                                illuminanceNorthVertical = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceNorthHorizontal
                            checker = "illuminanceNorthHorizontal"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceNorthHorizontal = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceSouthVertical
                            checker = "illuminanceSouthVertical"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceSouthVertical = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceSouthHorizontal
                            checker = "illuminanceSouthHorizontal"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceSouthHorizontal = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceEastVertical
                            checker = "illuminanceEastVertical"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceEastVertical = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceEastHorizontal
                            checker = "illuminanceEastHorizontal"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceEastHorizontal = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceWestVertical
                            checker = "illuminanceWestVertical"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceWestVertical = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceWestHorizontal
                            checker = "illuminanceWestHorizontal"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceWestHorizontal = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceTotal
                            checker = "illuminanceTotal"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceTotal = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceDirect
                            checker = "illuminanceDirect"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceDirect = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceDiffuse
                            checker = "illuminanceDiffuse"":"""
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("""," & "", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceDiffuse = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If
                            'property illuminanceGlare
                            checker = "illuminanceGlare"":"
                            pos = skyscannerCapability.IndexOf(checker)
                            lastPos = skyscannerCapability.IndexOf("}", pos + checker.Length)
                            If (pos > -1 And lastPos > -1) Then
                                illuminanceGlare = CInt(skyscannerCapability.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                            End If

                        End If
                    End If
                Catch
                End Try
            Catch ex As Exception
            End Try

        End Sub

    End Structure

    ''' <summary>
    ''' Values read from one zone object of a GET answer. The scalar fields are converted, while
    ''' parent, child zones, devices, links and scenes keep their raw JSON text so that it can be
    ''' inspected later.
    ''' </summary>
    Private Structure Zone
        Dim ID As String
        Dim name As String
        Dim type As String
        Dim managedBySystem As Boolean
        Dim hidden As Boolean
        Dim hierarchyDepth As Int32
        Dim parent As String
        Dim childZones As String
        Dim devices As String
        Dim linkedParents As String
        Dim linkedZones As String
        Dim linkedDevices As String
        Dim scenes As String
        ''' <summary>
        ''' Unlike the device parsing, all keys share one Try, so the first key that fails leaves
        ''' every later field unset. Keys are again found by their first occurrence anywhere in the
        ''' object text.
        ''' </summary>
        Public Sub FillZoneStructure(JSONString As String)
            Dim checker As String = ""
            Dim pos As Int32 = 0
            Dim lastPos As Int32 = 0
            'ID
            Try
                checker = """id"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        ID = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                    End If
                End If
                'name
                checker = """name"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        name = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                    End If
                End If
                'type
                checker = """type"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        type = JSONString.Substring(pos + checker.Length + 1, lastPos - pos - checker.Length - 1)
                    End If
                End If
                'managedBySystem
                checker = """managedBySystem"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        ' The value runs from after the key up to the next comma, with no quotes
                        ' to skip. For example, "managedBySystem":true, gives "true", which CBool
                        ' converts to True.
                        managedBySystem = CBool(JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                    End If
                End If
                'hidden
                checker = """hidden"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("," & "", pos)
                    If (lastPos > -1) Then
                        hidden = CBool(JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                    End If
                End If
                'hierarchyDepth
                checker = """hierarchyDepth"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf(",""", pos)
                    If (pos > -1 And lastPos > -1) Then
                        ' The value ends at a comma followed by a quote, that is, at the start of
                        ' the next key; "hierarchyDepth":2,"parent" gives 2.
                        hierarchyDepth = CInt(JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length))
                    End If
                End If
                'parent
                checker = """parent"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        ' No character is skipped after the key, so the kept text begins with the
                        ' opening brace of the parent object and stops before its final quote.
                        parent = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'childZones
                checker = """childZones"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        childZones = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'devices
                checker = """devices"":"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        devices = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'linkedParents
                checker = """linkedParents"":{"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        linkedParents = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'linkedZones
                checker = """linkedZones"":["
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        linkedZones = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'linkedDevices
                checker = """linkedDevices"":{"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        linkedDevices = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
                'scenes
                checker = """scenes"":{"
                pos = JSONString.IndexOf(checker)
                If pos > -1 Then
                    lastPos = JSONString.IndexOf("""}]," & "", pos)
                    If (pos > -1 And lastPos > -1) Then
                        scenes = JSONString.Substring(pos + checker.Length, lastPos - pos - checker.Length)
                    End If
                End If
            Catch

            End Try
        End Sub
    End Structure

    ''' <summary>
    ''' Description of the job in progress, filled by DRANETRA_Auftrag from the host words and read
    ''' throughout GoforGold and its helpers.
    ''' </summary>
    Public Structure Auftrag_Structure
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
    ''' The single job record. Because it is shared by all helpers, only one job can be processed at
    ''' a time without its fields being overwritten.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure

    Private RefNR As Int16
    Private GlbAnzahl As Int16

    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean

    Public Structure FehlerStationType
        Dim Status As Int32
        Dim Anzahl As Int32
        Dim fGR As Int32
        Dim fPV As Int32
        Dim fAnz As Int32
    End Structure
    Public FehlerStation(256) As FehlerStationType

    Public Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Int32
        Dim Status As Int32 '0 gestört, 1 in Ordnung, 2 Besetzt, Status 0 Ala es wird probiert zu verbinden, Wartezeiteinstellung Einstellung
    End Structure

    Public Verbindung(255) As VerbindungType

#Region "WebServiceCall"

    ''' <summary>
    ''' One client kept across jobs, relying on the Keep-Alive header. Connect replaces it, and
    ''' Command closes it when an answer is incomplete or a write fails. GoforGold reconnects on a
    ''' later job when it finds the client no longer connected.
    ''' </summary>
    Private tcpConnection As TcpClient
    ''' <summary>
    ''' Taken from tcpConnection in Connect. It is not renewed until Connect runs again.
    ''' </summary>
    Private Stream As NetworkStream
    Private shortBuffer() As Short
    Private offset As Short = 0
    ''' <summary>
    ''' True until the first job. That job copies the server name into IP, sets Port and connects;
    ''' later jobs reuse that connection whatever server name they carry.
    ''' </summary>
    Private starting As Boolean = True
    Private IP As String
    ''' <summary>
    ''' Set to 2222 before the first connect. The reconnect in GoforGold relies on it still holding
    ''' that value.
    ''' </summary>
    Private Port As Int32
    Private lastGR As Short
    Private lastPV As Short

    ''' <summary>
    ''' Set by Connect when a connect fails. GoforGold reports it once more at the end of the job
    ''' and then clears it together with ErrorNumber and FehlerMeldung.
    ''' </summary>
    Private ErrorStatus As Boolean = False
    Private ErrorNumber As Short
    Private FehlerMeldung As String

    Private Punkt As Boolean = False
    ''' <summary>
    ''' Fading times kept per element and kind. The key is the element id, an underscore and a
    ''' number, for example "abc_1". Number 0 is scene, 1 intensity, 3 color temperature and 5
    ''' color, as the array filling and array writes use them; plain writes use their data area as
    ''' the number. Entries live only as long as this instance.
    ''' </summary>
    Private fadingDictionary As New Dictionary(Of String, Int32)

    ''' <summary>
    ''' Scratch list reused by DeserializeJSONDevice, which clears it at the start of each call;
    ''' ZoneList serves DeserializeJSONZone the same way.
    ''' </summary>
    Private DeviceList As New List(Of String)
    Private ZoneList As New List(Of String)
    ''' <summary>
    ''' Prefix placed in front of every request path in Command.
    ''' </summary>
    Private basePath As String = "/rest/api/v1"
    ''' <summary>
    ''' Fills words 30 to 130 of MyArray with a full image of one device, but only for jobs with a
    ''' count above 99 and variable type 8. Two-word values are written low word first, through S2W
    ''' for Single and L2B for Integer. Fading times come from fadingDictionary under elementID plus
    ''' the kind number. A comparison of a numeric field with Nothing is a comparison with 0, and
    ''' the else branch writes 0 as well, so these checks only skip the conversion. An exception
    ''' stops the filling at that point, and later words keep their previous contents.
    ''' </summary>
    Private Sub buildZumtobelArrayVar(ByVal devices As Device, ByVal elementID As String)
        If gAuftrag.Anzahl > 99 And gAuftrag.VarTyp = 8 Then
            'Zumtobel Lichtrufsystem
            Try

                'Aktuelle Szene
                If devices.sceneNr <> Nothing Then
                    ' Assigned to a Short, so a scene number above 32767 throws. The outer Try
                    ' then ends the filling here.
                    MyArray(30) = devices.sceneNr
                Else
                    MyArray(30) = 0
                End If

                'Zeit Szene
                MyArray(31) = 0
                If fadingDictionary.ContainsKey(elementID & "_" & "0") Then
                    ' The stored fading value is narrowed to a Short. Word 32 is reserved and
                    ' always set to 0, so intensity occupies words 33 and 34.
                    MyArray(31) = CShort(fadingDictionary.Item(elementID & "_" & "0"))
                End If

                'Aktuelle Intensität
                MyArray(32) = 0
                If devices.intensity <> Nothing Then
                    ' The Single is split into its bit pattern: 1.0 (0x3F800000) gives word 33 = 0
                    ' and word 34 = 16256.
                    S2W(devices.intensity, MyArray(33), MyArray(34))
                Else
                    MyArray(33) = 0
                    MyArray(34) = 0
                End If
                'Zeit Intensität
                MyArray(35) = 0
                If fadingDictionary.ContainsKey(elementID & "_" & "1") Then
                    MyArray(35) = fadingDictionary.Item(elementID & "_" & "1")
                End If

                'Aktuelle Farbtemperatur
                If devices.temperature <> Nothing Then
                    ' The Integer is split low word first: 70000 (0x00011170) gives word 36 = 4464
                    ' and word 37 = 1.
                    L2B(devices.temperature, MyArray(36), MyArray(37))
                Else
                    MyArray(36) = 0
                    MyArray(37) = 0
                End If

                'Zeit Farbtemperatur
                MyArray(38) = 0
                If fadingDictionary.ContainsKey(elementID & "_" & "3") Then
                    MyArray(38) = fadingDictionary.Item(elementID & "_" & "3")
                End If

                'Aktuelle Farbe
                If devices.rgb IsNot Nothing Then
                    'R
                    If devices.red <> Nothing Then
                        MyArray(39) = devices.red
                    Else
                        MyArray(39) = 0
                    End If
                    'G
                    If devices.green <> Nothing Then
                        MyArray(40) = devices.green
                    Else
                        MyArray(40) = 0
                    End If
                    'B
                    If devices.blue <> Nothing Then
                        MyArray(41) = devices.blue
                    Else
                        MyArray(41) = 0
                    End If
                Else
                    MyArray(39) = 0
                    MyArray(40) = 0
                    MyArray(41) = 0
                End If

                'Zeit Farbe
                MyArray(42) = 0
                If fadingDictionary.ContainsKey(elementID & "_" & "5") Then
                    MyArray(42) = CShort(fadingDictionary.Item(elementID & "_" & "5"))
                End If

                'Drapierung
                MyArray(43) = 0
                'Motor Befehl
                MyArray(44) = 0
                'Motor Pos
                MyArray(45) = 0
                'Lamelle
                MyArray(46) = 0
                'Lamelle Pos
                MyArray(47) = 0
                'MulitSensor
                MyArray(48) = 0
                'MulitSensor
                MyArray(49) = 0
                'Präsenz
                If devices.SensorPresence Then

                    If devices.SensorPresence Then
                        MyArray(50) = 1
                    Else
                        MyArray(50) = 0
                    End If
                Else
                    MyArray(50) = 0

                End If
                ', Ultraschall, RFID, Relais, Analogeingang, digitaleingang, 
                'Helligkeit
                If devices.SensorBrightness <> Nothing Then
                    L2B(devices.SensorBrightness, MyArray(51), MyArray(52))
                Else
                    MyArray(51) = 0
                    MyArray(52) = 0
                End If
                'Helligkeit cal
                If devices.SensorBrightnessCalibrated <> Nothing Then
                    L2B(devices.SensorBrightnessCalibrated, MyArray(53), MyArray(54))
                Else
                    MyArray(53) = 0
                    MyArray(54) = 0
                End If
                'Windgeschwindigkeit
                If devices.windVelocity <> Nothing Then
                    S2W(devices.windVelocity, MyArray(55), MyArray(56))
                Else
                    MyArray(55) = 0
                    MyArray(56) = 0
                End If
                'Windrichtung
                If devices.windDirection <> Nothing Then
                    L2B(devices.windDirection, MyArray(57), MyArray(58))
                Else
                    MyArray(57) = 0
                    MyArray(58) = 0
                End If
                'Niederschlag
                If devices.precipitation Then
                    If devices.precipitation Then
                        MyArray(59) = 1
                    Else
                        MyArray(59) = 0
                    End If
                Else
                    MyArray(59) = 0
                End If
                'Temperatur Niederschlag
                If devices.SensorTemperatur <> Nothing Then
                    S2W(devices.SensorTemperatur, MyArray(60), MyArray(61))
                Else
                    MyArray(60) = 0
                    MyArray(61) = 0
                End If
                'Temperatur Gesamt
                If devices.SensorTemperaturMeasured <> Nothing Then
                    S2W(devices.SensorTemperaturMeasured, MyArray(62), MyArray(63))
                Else
                    MyArray(62) = 0
                    MyArray(63) = 0
                End If
                'Luftfeuchtigkeit Niederschlag
                If devices.SensorHumidity <> Nothing Then
                    S2W(devices.SensorHumidity, MyArray(64), MyArray(65))
                Else
                    MyArray(64) = 0
                    MyArray(65) = 0
                End If
                'Luftfeuchtigkeit Gesamt
                If devices.SensorHumidityMeasured <> Nothing Then
                    S2W(devices.SensorHumidityMeasured, MyArray(66), MyArray(67))
                Else
                    MyArray(66) = 0
                    MyArray(67) = 0
                End If
                'Luftqualität
                If devices.SensorVOC <> Nothing Then
                    L2B(devices.SensorVOC, MyArray(68), MyArray(69))
                Else
                    MyArray(68) = 0
                    MyArray(69) = 0
                End If
                'CO2
                If devices.SensorCO2 <> Nothing Then
                    L2B(devices.SensorCO2, MyArray(70), MyArray(71))
                Else
                    MyArray(70) = 0
                    MyArray(71) = 0
                End If
                'Luftdruck
                If devices.SensorAirPressure <> Nothing Then
                    S2W(devices.SensorAirPressure, MyArray(72), MyArray(73))
                Else
                    MyArray(72) = 0
                    MyArray(73) = 0
                End If
                'Lautstärke
                If devices.SensorNoise <> Nothing Then
                    L2B(devices.SensorNoise, MyArray(74), MyArray(75))
                Else
                    MyArray(74) = 0
                    MyArray(75) = 0
                End If
                'Helligkeitskanal3 Nord
                If devices.illuminanceNorthVertical <> Nothing Then
                    L2B(devices.illuminanceNorthVertical, MyArray(76), MyArray(77))
                Else
                    MyArray(76) = 0
                    MyArray(77) = 0
                End If
                'Helligkeitskanal2 Nord
                If devices.illuminanceNorthHorizontal <> Nothing Then
                    L2B(devices.illuminanceNorthHorizontal, MyArray(78), MyArray(79))
                Else
                    MyArray(78) = 0
                    MyArray(79) = 0
                End If
                'Helligkeitskanal3 Süd
                If devices.illuminanceSouthVertical <> Nothing Then
                    L2B(devices.illuminanceSouthVertical, MyArray(80), MyArray(81))
                Else
                    MyArray(80) = 0
                    MyArray(81) = 0
                End If
                'Helligkeitskanal2 Süd
                If devices.illuminanceSouthHorizontal <> Nothing Then
                    L2B(devices.illuminanceSouthHorizontal, MyArray(82), MyArray(83))
                Else
                    MyArray(82) = 0
                    MyArray(83) = 0
                End If
                'Helligkeitskanal3 Ost
                If devices.illuminanceEastVertical <> Nothing Then
                    L2B(devices.illuminanceEastVertical, MyArray(84), MyArray(85))
                Else
                    MyArray(84) = 0
                    MyArray(85) = 0
                End If
                'Helligkeitskanal2 Ost
                If devices.illuminanceEastHorizontal <> Nothing Then
                    L2B(devices.illuminanceEastHorizontal, MyArray(86), MyArray(87))
                Else
                    MyArray(86) = 0
                    MyArray(87) = 0
                End If
                'Helligkeitskanal3 West
                If devices.illuminanceWestVertical <> Nothing Then
                    L2B(devices.illuminanceWestVertical, MyArray(88), MyArray(89))
                Else
                    MyArray(88) = 0
                    MyArray(89) = 0
                End If
                'Helligkeitskanal2 West
                If devices.illuminanceWestHorizontal <> Nothing Then
                    L2B(devices.illuminanceWestHorizontal, MyArray(90), MyArray(91))
                Else
                    MyArray(90) = 0
                    MyArray(91) = 0
                End If
                'Helligkeitskanal1 Gesamt
                If devices.illuminanceTotal <> Nothing Then
                    L2B(devices.illuminanceTotal, MyArray(92), MyArray(93))
                Else
                    MyArray(92) = 0
                    MyArray(93) = 0
                End If
                'Helligkeitskanal1 Direkt
                If devices.illuminanceDirect <> Nothing Then
                    L2B(devices.illuminanceDirect, MyArray(94), MyArray(95))
                Else
                    MyArray(94) = 0
                    MyArray(95) = 0
                End If
                'Helligkeitskanal1 Diffus
                If devices.illuminanceDiffuse <> Nothing Then
                    L2B(devices.illuminanceDiffuse, MyArray(96), MyArray(97))
                Else
                    MyArray(96) = 0
                    MyArray(97) = 0
                End If
                'Blendung
                If devices.illuminanceGlare <> Nothing Then
                    L2B(devices.illuminanceGlare, MyArray(98), MyArray(99))
                Else
                    MyArray(98) = 0
                    MyArray(99) = 0
                End If
                'Variablender Software 1
                MyArray(100) = 0
                MyArray(101) = 0
                'Variablender Software 2
                MyArray(102) = 0
                MyArray(103) = 0
                'Variablender Software 3
                MyArray(104) = 0
                MyArray(105) = 0
                'Variablender Software 4
                MyArray(106) = 0
                MyArray(107) = 0
                'Variablender Software 5
                MyArray(108) = 0
                MyArray(109) = 0
                'Uhrzeit
                MyArray(110) = 0
                MyArray(111) = 0
                'Datum
                MyArray(112) = 0
                MyArray(113) = 0
                'Stunden
                MyArray(114) = 0
                'Minuten
                MyArray(115) = 0
                'Sekunden
                MyArray(116) = 0
                'Wochentag
                MyArray(117) = 0
                'Datumnummer
                MyArray(118) = 0
                'Versionnummer SW
                MyArray(119) = 0
                ' Szene Text

                Dim bytes() As Byte
                Dim ips() As Short
                Dim temp As String = devices.state
                ' The state text is padded to 21 characters. The loop runs from the text length to
                ' 20 inclusive, so a length of 5 gets 16 spaces. If the device has no state, temp
                ' is Nothing and Length throws, which leaves words 120 to 130 unchanged.
                If temp.Length < 20 Then
                    For ae As Integer = temp.Length To 20
                        temp += " "
                    Next
                End If
                bytes = System.Text.Encoding.ASCII.GetBytes(temp)
                ' Two characters go into each word, the first in the high byte, so "AB" becomes
                ' 16706. A 21-character text fills words 0 to 9 and leaves word 10 at 0. A text of
                ' 22 characters or more fills all 11 words copied to 120-130 with its first 22
                ' characters.
                ips = B2IArray(bytes)
                For e As Integer = 0 To 10
                    MyArray(120 + e) = ips(e)
                Next

            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Gibt den Namen des Motorkommandos zurück für den gesendeten Int-Wert (nach der Liste aus dem Zumtobel REST-Interface)
    ''' </summary>
    ''' <param name="commandNo"></param>
    ''' <returns></returns>
    Private Function getMotorCommand(ByVal commandNo As Integer) As String
        ' Maps a power-of-two command code to the command word used in the REST path. Codes 0 and
        ' any value that is not listed, including sums such as 3, give "NO". The read path in
        ' GoforGold maps the words back to the same codes.
        Select Case commandNo
            Case 0
                Return "NO"
            Case 1
                Return "STOP"
            Case 2
                Return "UP"
            Case 4
                Return "DOWN"
            Case 8
                Return "STEP_UP"
            Case 16
                Return "STEP_DOWN"
            Case 32
                Return "OPEN"
            Case 64
                Return "CLOSE"
            Case 128
                Return "STEP_OPEN"
            Case 256
                Return "STEP_CLOSE"
            Case 512
                Return "Left"
            Case 1024
                Return "Right"
            Case 2048
                Return "STEP_LEFT"
            Case 4096
                Return "STEP_RIGHT"
            Case Else
                Return "NO"
        End Select
    End Function
    ''' <summary>
    ''' Checks the Datatype of the Web Service and writes it to the Firmware Array
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <param name="valueArray"></param>
    ''' <remarks></remarks>
    Private Sub checkDataTypeWriteToArray(ByVal Data As String, ByRef valueArray() As Short)
        ' Writes one value read from the controller into valueArray from index 30 on, in the form
        ' chosen by the job's variable type. Callers pass numbers, which become text in the
        ' current culture. IsNumeric, CShort and CInt then read that text in the same culture. A
        ' Nothing value writes nothing. Values that are not numeric or are out of range write 0
        ' and give a code-0 report when in debug mode.
        If Data Is Nothing Then
            Exit Sub
        End If

        Select Case gAuftrag.VarTyp
            Case 0
                If IsNumeric(Data) Then
                    ' IsNumeric accepts any size, so numeric text beyond the Short range makes
                    ' CShort throw. That exception reaches the outer handler in GoforGold and
                    ' becomes error 9000.
                    valueArray(30) = CShort(Data)
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - VDFABSOLUT" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 1
                If IsNumeric(Data) Then
                    If CInt(Data) <> 0 Then
                        ' Type 1 reduces any nonzero number to 1, so 5 or -3 give 1 and only 0
                        ' gives 0.
                        valueArray(30) = 1
                    Else
                        valueArray(30) = 0
                    End If
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - Boolean" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 2
                If IsNumeric(Data) Then
                    If CInt(Data) > -1 And CInt(Data) < 256 Then
                        valueArray(30) = CShort(Data)
                    Else
                        valueArray(30) = 0
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value exceeding VDF DataType - Byte" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                        End If
                    End If
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - Byte" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 3
                If IsNumeric(Data) Then
                    If CInt(Data) > -32769 And CInt(Data) < 32768 Then
                        valueArray(30) = CShort(Data)
                    Else
                        valueArray(30) = 0
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value exceeding VDF DataType - Integer" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                        End If
                    End If
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - Integer" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 4
                If IsNumeric(Data) Then
                    Dim bytes(4) As Byte
                    ' The Integer is split low word first. For example, 70000 gives word 30 = 4464
                    ' and word 31 = 1, which W2L joins back into 70000.
                    bytes = BitConverter.GetBytes(CInt(Data))
                    valueArray(30) = B2I(bytes(0), bytes(1))
                    valueArray(31) = B2I(bytes(2), bytes(3))
                Else
                    valueArray(30) = 0
                    valueArray(31) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - DInt" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If


            Case 5
                If IsNumeric(Data) Then
                    Dim bytes(4) As Byte
                    ' The Single's bit pattern is split the same way: 50.0 (0x42480000) gives word
                    ' 30 = 0 and word 31 = 16968.
                    bytes = BitConverter.GetBytes(CSng(Data))
                    valueArray(30) = B2I(bytes(0), bytes(1))
                    valueArray(31) = B2I(bytes(2), bytes(3))
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - Real" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 6
                ' Text is padded with count minus length plus 3 spaces when the count is longer
                ' than the text. With a count of 10, "abc" becomes 13 characters. B2IArray then
                ' packs the first 12 characters into six words, and the 13th character is dropped.
                If gAuftrag.Anzahl > Data.Length Then
                    For i As Integer = 0 To gAuftrag.Anzahl - Data.Length + 2
                        Data = Data & " "
                    Next
                End If


                Dim bytes() As Byte
                bytes = System.Text.Encoding.ASCII.GetBytes(Data)
                Dim ips() As Short = B2IArray(bytes)
                ' The job's offset counts in packed words. It skips that many words of the text,
                ' and the rest is written from word 30 on. A longer text writes further into the
                ' register image.
                For i As Integer = 0 To ips.Length - 1 - gAuftrag.Offset
                    valueArray(30 + i) = ips(i + gAuftrag.Offset)
                Next


            Case 7
                If IsNumeric(Data) Then
                    If CInt(Data) > -1 And CInt(Data) < 65536 Then
                        ' Numbers 0 to 65535 keep their low 16 bits as a signed Short, so 65535 is
                        ' stored as -1 and 40000 as -25536.
                        valueArray(30) = BitConverter.ToInt16(BitConverter.GetBytes(CInt(Data)), 0)
                    Else
                        valueArray(30) = 0
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value exceeding VDF DataType - Word" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                        End If
                    End If
                Else
                    valueArray(30) = 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Value DataType not matching VDF DataType - Word" & " " & "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")", 0, valueArray)
                    End If
                End If
            Case 8
                If gAuftrag.Anzahl > Data.Length Then
                    For i As Integer = 0 To gAuftrag.Anzahl - Data.Length + 2
                        Data = Data & " "
                    Next
                End If

                Dim bytes() As Byte
                Dim ips() As Short
                bytes = System.Text.Encoding.ASCII.GetBytes(Data)
                ips = B2IArray(bytes)
                For i As Integer = 0 To ips.Length - 1 - gAuftrag.Offset
                    valueArray(30 + i) = ips(i + gAuftrag.Offset)
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Findet das erste Auftreten des Suchbegriffs im Array und gibt den Index zurück. Gibt bei keinem Treffer -1 zurück
    ''' </summary>
    ''' <param name="searchTerm"></param>
    ''' <param name="arrayToSearchIn"></param>
    ''' <returns></returns>
    Private Function findArrayElement(ByVal searchTerm As String, ByVal arrayToSearchIn As String()) As Integer
        ' Case-insensitive linear search that returns the first matching index, or -1 when nothing
        ' matches or the array is empty.
        Dim idx As Integer = -1
        For i As Integer = 0 To arrayToSearchIn.Length - 1
            If arrayToSearchIn(i).ToLower = searchTerm.ToLower Then
                idx = i
                Exit For
            End If
        Next
        Return idx
    End Function

    ''' <summary>
    ''' Convert two short to single
    ''' </summary>
    ''' <param name="Wert1"></param>
    ''' <param name="Wert2"></param>
    ''' <returns></returns>
    Public Function W2S(ByVal Wert1 As Short, ByVal Wert2 As Short) As Single
        ' Inverse of S2W. Wert1 supplies bytes 0-1 and Wert2 bytes 2-3 of the Single, so (0,
        ' 16968) gives 50.0 and (0, 16256) gives 1.0. The fifth array element is ignored by
        ' ToSingle.
        Dim bytes(4) As Byte
        I2B(Wert1, bytes(0), bytes(1))
        I2B(Wert2, bytes(2), bytes(3))
        Dim SWert As Single = BitConverter.ToSingle(bytes, 0)
        Return SWert
    End Function
    ''' <summary>
    ''' Inverse of L2B: Wert1 is the low word and Wert2 the high word, so (4464, 1) gives 70000.
    ''' </summary>
    Public Function W2L(ByVal Wert1 As Short, ByVal Wert2 As Short) As Int32
        Dim bytes(4) As Byte
        I2B(Wert1, bytes(0), bytes(1))
        I2B(Wert2, bytes(2), bytes(3))
        Dim iWert As Int32 = BitConverter.ToInt32(bytes, 0)
        Return iWert
    End Function

    'Converts Byte Array to Int16 Array
    'Added 01.20.2005
    Public Function B2IArray(ByVal ByteArray() As Byte) As Short()
        ' Packs pairs of bytes into words with the first byte high, using B2I with the arguments
        ' swapped. The result has (length + 1) \ 2 + 1 elements. A trailing odd byte is not
        ' packed, and the extra elements stay 0; "ABC" gives 16706, 0, 0. The local MyArray
        ' shadows the class field.
        Dim MyArray(((ByteArray.Length + 1) \ 2)) As Short
        For i As Integer = 0 To (ByteArray.Length - 2) Step 2
            MyArray(i \ 2) = B2I(ByteArray(i + 1), ByteArray(i + 0))
        Next
        Return MyArray
    End Function
    'Converts Byte to Int16
    'Edited 01.20.2005
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        ' Byte1 becomes the low byte and Byte2 the high byte, so B2I(&H42, &H41) gives &H4142,
        ' which is 16706.
        Dim bytes(2) As Byte
        bytes(0) = Byte1
        bytes(1) = Byte2
        Return BitConverter.ToInt16(bytes, 0)
    End Function
    'Reserved! Converts Single to Word, Dword
    Private Sub S2W(ByVal SWert As Single, ByRef Wert1 As Short, ByRef Wert2 As Short)
        ' Splits the Single's four bytes into two words, low half into Wert1 and high half into
        ' Wert2, matching W2S.
        Dim bytes(4) As Byte
        bytes = BitConverter.GetBytes(SWert)
        Wert1 = BitConverter.ToInt16(bytes, 0)
        Wert2 = BitConverter.ToInt16(bytes, 2)
    End Sub

    'Reserved! Converts Integer to Word, Word
    Private Sub L2B(ByRef iWert As Integer, ByRef Wert1 As Short, ByRef Wert2 As Short)
        ' Same split for an Integer; -1 gives -1 in both words. Any exception leaves Wert1 and
        ' Wert2 as they were.
        Try
            Dim bytes(4) As Byte
            bytes = BitConverter.GetBytes(iWert)
            Wert1 = BitConverter.ToInt16(bytes, 0)
            Wert2 = BitConverter.ToInt16(bytes, 2)

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

        End Try
    End Sub

    'Reserved! Converts Integer to Byte, Byte
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        ' Puts the low byte into bWert1 and the high byte into bWert2; &H4142 gives &H42 and &H41.
        Try
            Dim bytes(2) As Byte
            bytes = BitConverter.GetBytes(iWert)
            bWert1 = bytes(0)
            bWert2 = bytes(1)

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

        End Try
    End Sub

    'Reserved! pausiert die Zeit (=sleeptime)
    Public Sub Sleep(ByVal ms As Int32)
        ' Blocks the calling thread, which is the host's thread when called during a job.
        System.Threading.Thread.Sleep(ms)
    End Sub

    'Reserved! Verhindert das Einfrieren des Requestors , bzw. der gesammten Applikation!
    'ProcessEvents / Keine Steuerung über shift-F1 !!
    Public Sub Doevents()
        ' Processes pending Windows messages on the calling thread so that its window stays
        ' responsive during long waits.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Initializes the TCPClient object, connects to the Server IP and gets the NetworkStream
    ''' </summary>
    ''' <param name="useSSL"></param>
    ''' <param name="IPAdr"></param>
    ''' <param name="errorFlag"></param>
    ''' <remarks></remarks>
    Private Sub Connect(ByVal useSSL As Boolean, ByVal IPAdr As String, ByRef errorFlag As Boolean)
        ' Opens a new connection to IPAdr on Port, closing any previous client first. The stream
        ' is taken only for a plain connection. On any failure the ByRef flag is set, which both
        ' callers pass as ErrorStatus. The failure is reported at once with code 100, and
        ' GoforGold reports the same message again at the end of the job.
        Try
            If tcpConnection IsNot Nothing Then tcpConnection.Close()
            tcpConnection = New TcpClient
            ' Blocks until the connection is made or fails.
            tcpConnection.Connect(IPAdr, Port)
            If Not useSSL Then
                If tcpConnection.Client.Connected Then
                    Stream = tcpConnection.GetStream()
                End If
            Else
                If tcpConnection.Client.Connected Then

                End If
            End If
        Catch ex As Exception
            errorFlag = True
            ErrorNumber = 100
            FehlerMeldung = "connecting to:" & " " & IPAdr & " " & "failed"
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error: " & FehlerMeldung, ErrorNumber, MyArray)
        End Try

    End Sub

    ''' <summary>
    ''' Percent-encodes seven characters of the path that the request would otherwise not carry as
    ''' plain path text. "/setcolor/[255,0,0]/50" becomes "/setcolor/%5B255%2C0%2C0%5D/50". Slashes
    ''' and percent signs are left as they are.
    ''' </summary>
    Private Function StringToHTTPString(ByVal Convert As String) As String
        Convert = Convert.Replace("[", "%5B")
        Convert = Convert.Replace("]", "%5D")
        Convert = Convert.Replace(",", "%2C")
        Convert = Convert.Replace(";", "%3B")
        Convert = Convert.Replace("(", "%28")
        Convert = Convert.Replace(")", "%29")
        Convert = Convert.Replace("=", "%3D")

        Return Convert
    End Function

    'Sendet die Anfrage an den Server und liest die Antwort.
    Private Function Command(ByVal commandLine As String, method As String, ByRef errorCode As Integer)
        ' Sends one request over the shared stream and reads the answer. With no declared return
        ' type the result is an Object. A GET whose path contains /zones or /devices and whose
        ' body is longer than two characters returns Zone() or Device(). Other requests return the
        ' body text. Nothing is returned when writing the request fails, and "" on any other
        ' exception. errorCode receives the numeric HTTP status when one can be read.
        Try
            'UrlencodedMIME Problematik
            Dim sb As New StringBuilder()

            Dim answer As String = ""
            'special characters encoded
            commandLine = StringToHTTPString(commandLine)


            ' For example, GET /rest/api/v1/devices/abc HTTP/1.1. The path is the one already
            ' encoded by StringToHTTPString.
            sb.Append(method.ToUpper.Trim & " " & basePath & commandLine & " HTTP/1.1" & vbCrLf)

            sb.Append("Host: " & gAuftrag.ServerName & vbCrLf)
            sb.Append("Accept:application/json" & vbCrLf)
            ' Asks the server to keep the socket open, so that the next job can reuse
            ' tcpConnection without connecting again.
            sb.Append("Connection:Keep-Alive" & vbCrLf)
            sb.Append("Pragma:no-cache" & vbCrLf)
            sb.Append("Cache-Control:no-cache" & vbCrLf)
            sb.Append(vbCrLf)

            If method.ToUpper = "POST" Then
                ' Every POST request line is reported with code 0, whether or not debug mode is
                ' on.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, method.ToUpper.Trim & " " & basePath & commandLine & " HTTP/1.1", 0, MyArray)
            End If

            ' Encoding.ASCII turns any non-ASCII character in the path or host into a question
            ' mark.
            Dim byteRead = System.Text.Encoding.ASCII.GetBytes(sb.ToString)

            Try
                Stream.Write(byteRead, 0, byteRead.Length)
                Stream.Flush()
            Catch exc As System.IO.IOException
                ' The connection is closed on an IOException, so the next job finds it
                ' disconnected and reconnects. errorCode is left unchanged.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection Error", 999, MyArray)
                'Gratwanderung.... tot oder lebendig
                Stream.Close()
                tcpConnection.Close()
                Return Nothing
            Catch exo As System.ObjectDisposedException
                ' Raised when the stream was already disposed, for example after an earlier close.
                ' It is reported as 998 and nothing is sent.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection Error: Socket disposed", 998, MyArray)
                Return Nothing
            End Try

            'Jetzt lesen
            Dim Buffer(32000) As Byte
            Dim totallen As Integer = 0
            Dim cnt As Integer = 0
            ' Waits at most 50 rounds of 10 ms, about half a second, for the first bytes of the
            ' answer. The read loop below shares the same counter.
            While Not Stream.DataAvailable And cnt < 50
                Threading.Thread.Sleep(10)
                cnt += 1
            End While
            ' Reading goes on until the head and as many body bytes as its Content-Length names
            ' have arrived, so an answer in several segments is read whole; pauses between them
            ' are waited out within the same 50 rounds. Without Content-Length it stops as soon as
            ' no more bytes are buffered. At most 32001 bytes per Read call, appended chunk by chunk.
            Dim sollLen As Integer = Integer.MaxValue
            While Stream.DataAvailable Or (totallen > 0 And totallen < sollLen And cnt < 50)
                If Stream.DataAvailable Then
                    Dim len As Integer = Stream.Read(Buffer, 0, Buffer.Length)
                    totallen += len
                    If len > 0 Then
                        answer += System.Text.Encoding.UTF8.GetString(Buffer, 0, len)
                    End If
                    Dim kopfEnde As Integer = answer.IndexOf(vbCrLf & vbCrLf)
                    Dim lenPos As Integer = answer.ToLower.IndexOf("content-length:")
                    ' Expected total is end of head, plus 4 for the blank line, plus
                    ' Content-Length. A head ending at 100 with Content-Length: 250 gives 354. Val
                    ' reads the number after the colon, skipping the leading space. Without the
                    ' header the length part is 0, so reading stops at the end of the head once
                    ' nothing more is buffered.
                    If kopfEnde > -1 Then sollLen = kopfEnde + 4 + If(lenPos > -1 And lenPos < kopfEnde, CInt(Val(answer.Substring(lenPos + 15, answer.IndexOf(vbCr, lenPos) - lenPos - 15))), 0)
                Else
                    Threading.Thread.Sleep(10)
                    cnt += 1
                End If
            End While
            ' An answer that has not begun or not ended by then is given up and the connection
            ' closed, so that its late bytes are not read as the answer to the next request; the
            ' next job reconnects.
            If totallen < sollLen Then tcpConnection.Close()

            ' An answer of three bytes or fewer is not parsed, so ecode keeps "200" and the JSON
            ' stays empty.
            Dim ecode As String = "200"
            Dim jsonAnswer As String = ""
            If totallen > 3 Then
                jsonAnswer = GetJSONOutOfReturn(answer, ecode)
            End If

            If IsNumeric(ecode) Then
                errorCode = CInt(ecode)
            End If

            ' Only GET answers are turned into structures. The test looks at the encoded path, so
            ' any path containing /zones or /devices qualifies, including one for a single
            ' element.
            If jsonAnswer.Length > 2 And method.ToUpper = "GET" Then
                If commandLine.IndexOf("/zones") > -1 Then
                    Dim zones() As Zone = DeserializeJSONZone(jsonAnswer)
                    Return zones
                End If
                If commandLine.IndexOf("/devices") > -1 Then
                    Dim devices() As Device = DeserializeJSONDevice(jsonAnswer)
                    Return devices
                End If
            End If

            Return jsonAnswer
        Catch ex As Exception
            ' Any unexpected exception gives an empty text and leaves errorCode as it was.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Get the JSON Body from the HTTP Return
    ''' </summary>
    ''' <param name="answer"></param>
    ''' <param name="errorCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetJSONOutOfReturn(ByVal answer As String, ByRef errorCode As String) As String
        ' Takes the status code from the first line and the body from after the blank line. For
        ' "HTTP/1.1 404 Not Found", the text after "HTTP/1.1" up to the first line end is "404 Not
        ' Found", cut at the space to "404". The body has its line breaks turned into spaces. Any
        ' exception leaves the body empty and errorCode as far as it got.
        Dim result As String = ""
        Try
            Dim cnt As Short
            Dim lastcnt As Short
            Dim checker As String = ""
            checker = "HTTP/1.1"
            lastcnt = answer.IndexOf(checker) + checker.Length
            checker = vbCrLf & ""
            cnt = answer.IndexOf(checker)
            If lastcnt > -1 And cnt > -1 Then
                errorCode = answer.Substring(lastcnt + 1, cnt - lastcnt).Trim
                errorCode = errorCode.Substring(0, errorCode.IndexOf(" "c)).Trim
                checker = vbCrLf & "" & vbCrLf
                ' Starts at the blank line, so the two line breaks are included and are removed by
                ' the Replace and Trim that follow.
                result = answer.Substring(answer.IndexOf(checker))
                'Entferne vbcrlf
                result = result.Replace(vbCrLf, " ").Trim
            End If
        Catch

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Splits the answer into one text per device and fills a Device for each. Each element starts
    ''' at {"id": and ends after the first "}}" that is followed by a comma. The last element has no
    ''' such comma and runs to the answer's end minus one character, which drops the closing bracket
    ''' of an array. When no {"id": is found, IndexOf gets -1 as its start and throws, and the
    ''' function returns Nothing.
    ''' </summary>
    Private Function DeserializeJSONDevice(ByVal JSONAnswer As String) As Device()
        Try

            DeviceList.Clear()

            'Name
            Dim noMoreElements As Boolean = False
            Dim firstIdx As Int32 = 0
            Dim startIndex As Int32 = 0
            'Scenes werden eingzeln abgelegt
            While Not noMoreElements
                firstIdx = JSONAnswer.IndexOf("{""id"":", startIndex)
                startIndex = JSONAnswer.IndexOf("}}," & "", firstIdx)
                If startIndex > -1 Then
                    ' The +2 keeps both closing braces; startIndex then points at them, and the
                    ' next search for {"id": begins there.
                    DeviceList.Add(JSONAnswer.Substring(firstIdx, startIndex - firstIdx + 2))
                Else
                    'no Comma = Last Element
                    DeviceList.Add(JSONAnswer.Substring(firstIdx, JSONAnswer.Length - firstIdx - 1))
                    noMoreElements = True
                End If

            End While

            Dim deviceArray((DeviceList.Count - 1)) As Device
            For i As Int32 = 0 To DeviceList.Count - 1
                ' Punkt is passed in because the structure cannot see the class field. It must
                ' already be set by DRANETRA_INIT.
                deviceArray(i).FillDeviceStructure(DeviceList.Item(i), Punkt)
            Next
            Return deviceArray
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same splitting as for devices, but an element ends at the first "]}" followed by a comma,
    ''' which is where a zone's closing list and brace meet.
    ''' </summary>
    Private Function DeserializeJSONZone(ByVal JSONAnswer As String) As Zone()
        Try
            ZoneList.Clear()

            'Name
            Dim noMoreElements As Boolean = False
            Dim firstIdx As Int32 = 0
            Dim lastIdx As Int32 = 0
            'Scenes werden eingzeln abgelegt
            While Not noMoreElements
                firstIdx = JSONAnswer.IndexOf("{""id"":", lastIdx)
                lastIdx = JSONAnswer.IndexOf("]}," & "", firstIdx)
                If lastIdx > -1 Then
                    ZoneList.Add(JSONAnswer.Substring(firstIdx, lastIdx - firstIdx + 2))
                Else
                    'no Comma = Last Element
                    ZoneList.Add(JSONAnswer.Substring(firstIdx, JSONAnswer.Length - firstIdx - 1))
                    noMoreElements = True
                End If

            End While

            Dim zones((ZoneList.Count - 1)) As Zone
            For i As Int32 = 0 To ZoneList.Count - 1
                zones(i).FillZoneStructure(ZoneList.Item(i))
            Next
            Return zones
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gibt die Nachricht zum Fehlercode zurück
    ''' </summary>
    ''' <param name="HTTPErrorCode"></param>
    ''' <returns></returns>
    Private Function GetHTTPErrorMessage(ByVal HTTPErrorCode As Integer) As String
        ' Gives a fixed text for 404 and 405; any other code becomes "HTTPError: " followed by the
        ' number.
        Dim result As String = ""
        Select Case HTTPErrorCode
            Case 404
                result = "ResourceNotFoundById: The resource was not found by its id"
            Case 405
                result = "ResourceNotSupported: The resource is not supported by the element"
            Case Else
                result = "HTTPError: " & HTTPErrorCode
        End Select

        Return result
    End Function

#Region "GoforGold"
    ''' <summary>
    ''' Processes the job held in gAuftrag and MyArray and reports its outcome through the host
    ''' callback. The order is: connect on the first job, split the global name, check the
    ''' connection, then read (type 2) or write (type 3). A reconnect replaces the job when the
    ''' socket is found closed. errorCode starts at 0 and only a Command call changes it.
    ''' </summary>
    Public Sub GoforGold()
        Dim errorCode As Integer
        Try
            Dim devices() As Device

            Dim useSSL As Boolean = False
            'Global name resolution is ugly
            Dim globString As String = ""
            Dim gid As String = ""
            Dim gtype As String = ""
            Dim gaddname As String = ""

            Try
                ' Runs once per instance. A failure here does not reset the flag, so later jobs
                ' reach the reconnect branch below instead.
                If starting Then
                    'Init
                    starting = False
                    IP = gAuftrag.ServerName
                    Port = 2222
                    'Connect
                    Connect(useSSL, IP, ErrorStatus)
                End If
            Catch
                ' Code 400 covers exceptions from the IP and port setup and from the connect call
                ' that Connect itself lets through.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error connecting to Controller - " & IP, 400, MyArray)
            End Try

            globString = ""
            gid = ""
            gtype = ""
            gaddname = ""
            'Globalstring setzen
            If gAuftrag.GlobalName.Length > 0 Then
                globString = gAuftrag.GlobalName
                ' The global name has the form id #%# type #%# name #%# element. For example, "7
                ' #%# Device #%# Lamp #%# abc-123" gives gid "7", gtype "Device", gaddname "Lamp"
                ' and globString "abc-123". Without any separator the whole text stays in
                ' globString and gtype stays empty. With fewer than three separators a Substring
                ' length goes negative, and the outer handler reports 9000.
                Dim cnt As Integer = gAuftrag.GlobalName.IndexOf("#%#")
                Dim lastcnt As Integer = 0
                If cnt > -1 Then
                    gid = gAuftrag.GlobalName.Substring(0, cnt).Trim
                    lastcnt = gAuftrag.GlobalName.IndexOf("#%#", cnt + 3)
                    gtype = gAuftrag.GlobalName.Substring(cnt + 3, lastcnt - cnt - 3).Trim
                    cnt = lastcnt + 3
                    lastcnt = gAuftrag.GlobalName.IndexOf("#%#", cnt)
                    gaddname = gAuftrag.GlobalName.Substring(cnt, lastcnt - cnt).Trim
                    cnt = lastcnt + 3
                    lastcnt = gAuftrag.GlobalName.IndexOf("#%#", cnt + 3)
                    globString = gAuftrag.GlobalName.Substring(cnt, gAuftrag.GlobalName.Length - cnt).Trim
                End If
            End If

            ' Codes 98 and 99 end the job before any request is sent. The Finally block still
            ' reopens the gate for the next job.
            If gtype.Length = 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "wrong global name for PV" & " - " & gAuftrag.GR & "/" & gAuftrag.PV, 98, MyArray)
                Return 'Kein Sollwert
            End If

            If globString.Length = 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "wrong global name for PV" & " - " & gAuftrag.GR & "/" & gAuftrag.PV, 99, MyArray)
                Return 'Kein Sollwert
            End If

            ' A job runs only on a client that exists and whose socket reported connected at its
            ' last operation; otherwise it is replaced by a reconnect attempt.
            If tcpConnection IsNot Nothing Then
                If tcpConnection.Client IsNot Nothing AndAlso tcpConnection.Client.Connected Then
                    Select Case gAuftrag.Auftragstyp
                        Case 2
                            'Lesen leere Variablen
                            Dim leer As String = ""
                            Select Case gtype
                                ' Zone reads send no request; they report success with MyArray as
                                ' the host sent it.
                                Case "Zone"
                                    'Zone
                                    Select Case gAuftrag.Datenbereich
                                        Case Else
                                            'leer
                                            errorCode = 200
                                            ErrorStatus = False
                                            leer = ""
                                    End Select

                                Case "Device"
                                    'Device
                                    devices = TryCast(Command("/devices/" & globString, "GET", errorCode), Device())
                                    If devices IsNot Nothing Then
                                        'SOLLWERTE (REALTIME)
                                        Select Case gAuftrag.Datenbereich
                                            Case 0
                                                'Aktuelle Szene
                                                checkDataTypeWriteToArray(devices(0).sceneNr, MyArray)
                                            Case 1
                                                'Aktuelle Intensität
                                                checkDataTypeWriteToArray(devices(0).intensity, MyArray)
                                            Case 2
                                                'Zeit Intensität
                                            Case 3
                                                'Aktuelle Farbtemperatur
                                                checkDataTypeWriteToArray(devices(0).temperature, MyArray)
                                            Case 4
                                                'Zeit Farbtemperatur
                                            Case 5
                                                'Aktuelle Farbe
                                                If gAuftrag.Anzahl = 3 Then
                                                    ' Only a job counting three words gets the color.
                                                    ' Red, green and blue go straight into words 30 to
                                                    ' 32 without passing through the variable-type
                                                    ' conversion.
                                                    If devices(0).rgb.Length > 0 Then
                                                        MyArray(30) = devices(0).red
                                                        MyArray(31) = devices(0).green
                                                        MyArray(32) = devices(0).blue
                                                    End If
                                                End If
                                            Case 6
                                                'Motor Befehl
                                                Dim motorCmd As String = devices(0).motorCommand.ToUpper
                                                Select Case motorCmd
                                                    Case "NO"
                                                        checkDataTypeWriteToArray(0, MyArray)
                                                    Case "STOP"
                                                        checkDataTypeWriteToArray(1, MyArray)
                                                    Case "UP"
                                                        checkDataTypeWriteToArray(2, MyArray)
                                                    Case "DOWN"
                                                        checkDataTypeWriteToArray(4, MyArray)
                                                    Case "STEP_UP"
                                                        checkDataTypeWriteToArray(8, MyArray)
                                                    Case "STEP_DOWN"
                                                        checkDataTypeWriteToArray(16, MyArray)
                                                    Case "OPEN"
                                                        checkDataTypeWriteToArray(32, MyArray)
                                                    Case "CLOSE"
                                                        checkDataTypeWriteToArray(64, MyArray)
                                                    Case "STEP_OPEN"
                                                        checkDataTypeWriteToArray(128, MyArray)
                                                    Case "STEP_CLOSE"
                                                        checkDataTypeWriteToArray(256, MyArray)
                                                    Case "LEFT"
                                                        checkDataTypeWriteToArray(512, MyArray)
                                                    Case "RIGHT"
                                                        checkDataTypeWriteToArray(1024, MyArray)
                                                    Case "STEP_LEFT"
                                                        checkDataTypeWriteToArray(2048, MyArray)
                                                    Case "STEP_RIGHT"
                                                        checkDataTypeWriteToArray(4096, MyArray)
                                                End Select
                                            Case 7
                                                'Motor Pos
                                                checkDataTypeWriteToArray(devices(0).motorPosition, MyArray)
                                            Case 8
                                                'Lamelle
                                                Dim tiltCmd As String = devices(0).tiltCommand.ToUpper
                                                Select Case tiltCmd
                                                    Case "NO"
                                                        checkDataTypeWriteToArray(0, MyArray)
                                                    Case "STOP"
                                                        checkDataTypeWriteToArray(1, MyArray)
                                                    Case "UP"
                                                        checkDataTypeWriteToArray(2, MyArray)
                                                    Case "DOWN"
                                                        checkDataTypeWriteToArray(4, MyArray)
                                                    Case "STEP_UP"
                                                        checkDataTypeWriteToArray(8, MyArray)
                                                    Case "STEP_DOWN"
                                                        checkDataTypeWriteToArray(16, MyArray)
                                                    Case "OPEN"
                                                        checkDataTypeWriteToArray(32, MyArray)
                                                    Case "CLOSE"
                                                        checkDataTypeWriteToArray(64, MyArray)
                                                    Case "STEP_OPEN"
                                                        checkDataTypeWriteToArray(128, MyArray)
                                                    Case "STEP_CLOSE"
                                                        checkDataTypeWriteToArray(256, MyArray)
                                                    Case "LEFT"
                                                        checkDataTypeWriteToArray(512, MyArray)
                                                    Case "RIGHT"
                                                        checkDataTypeWriteToArray(1024, MyArray)
                                                    Case "STEP_LEFT"
                                                        checkDataTypeWriteToArray(2048, MyArray)
                                                    Case "STEP_RIGHT"
                                                        checkDataTypeWriteToArray(4096, MyArray)
                                                End Select
                                            Case 9
                                                'Lamelle Pos
                                                checkDataTypeWriteToArray(devices(0).tiltPosition, MyArray)
                                            Case 10
                                                ' Szene Text
                                                checkDataTypeWriteToArray(devices(0).state, MyArray)
                                            Case 12
                                                'InstrumentStatus VAR
                                                buildZumtobelArrayVar(devices(0), globString)
                                            Case Else
                                                leer = ""
                                        End Select
                                    Else
                                        'Device konnte nicht gelesen werden Fehler
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "refreshing device status failed" & " - " & globString, 500, MyArray)
                                        ' With status 200 the job ends after the 500 report. With
                                        ' any other status the code falls through, so the HTTP
                                        ' error is reported as well. For example, a 404 gives the
                                        ' 500 report and then "Error: ResourceNotFoundById..."
                                        ' with code 404.
                                        If errorCode = 200 Then Return
                                    End If
                            End Select
                            'Nachricht ob Auftrag gelesen oder nicht erfolgreich verarbeitet!
                            If errorCode = 200 And ErrorStatus = False Then
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Else
                                ErrorNumber = CShort(errorCode)
                                FehlerMeldung = GetHTTPErrorMessage(errorCode)
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error: " & FehlerMeldung, ErrorNumber, MyArray)
                            End If

                        Case 3
                            'SCHREIBEN
                            Try
                                Select Case gAuftrag.Datenbereich
                                    Case 0, 1, 2, 3, 4, 11
                                        ' For data areas 0-4 and 11, word 31 carries a fading
                                        ' time, kept under the id and the area number. A new key
                                        ' is stored and the command is sent. A different stored
                                        ' time is updated and the job ends without sending a
                                        ' command. The same time lets the command go out. For
                                        ' example, scene 5 with time 2 stores 2 and sends the
                                        ' scene; then scene 6 with time 3 only stores 3; repeating
                                        ' it then sends scene 6 with 3000.
                                        If fadingDictionary.ContainsKey(globString & "_" & gAuftrag.Datenbereich) Then
                                            'Compare Values (Value auf Script reduziert)
                                            If fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) <> MyArray(31) Then
                                                'Set new Value
                                                fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) = MyArray(31)
                                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                If DebugMode Then
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time set for id: " & globString, 0, MyArray)
                                                End If
                                                Return
                                            End If
                                        Else
                                            'Add new entry
                                            fadingDictionary.Add(globString & "_" & gAuftrag.Datenbereich, MyArray(31))
                                        End If
                                End Select
                            Catch
                            End Try

                            'Schreiben
                            Select Case gtype
                                Case "Zone"
                                    Select Case gAuftrag.Datenbereich
                                        Case 0
                                            'Szene Absolut
                                            Dim sceneNo As Integer = MyArray(30)
                                            Dim sceneTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                ' Reading the key cannot fail here, because the
                                                ' block above adds it for this area. The stored
                                                ' value times 1000 gives the time segment, so 2
                                                ' becomes 2000. Without a count of two words the
                                                ' time is 10.
                                                sceneTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/zones/" & globString & "/scenecapability/callscene/" & sceneNo.ToString & "/" & sceneTime, "POST", errorCode)
                                        Case 1
                                            'Intensitätsabsolut
                                            Dim intens As Integer = MyArray(30)
                                            Dim intensTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                intensTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/zones/" & globString & "/lightingcapability/setintensity/" & intens.ToString & "/" & intensTime, "POST", errorCode)
                                        Case 2
                                            'Intensitätsrelativ
                                            Dim relative As Integer = MyArray(30)
                                            Dim relNo As String = ""
                                            Dim relTime As Integer = MyArray(31)
                                            ' 0, 1 and 2 select STOP, UP and DOWN. Any other value
                                            ' leaves the segment empty. The time is word 31 as
                                            ' sent, not multiplied.
                                            Select Case relative
                                                Case 0
                                                    relNo = "STOP"
                                                Case 1
                                                    relNo = "UP"
                                                Case 2
                                                    relNo = "DOWN"
                                            End Select
                                            Command("/zones/" & globString & "/lightingcapability/" & relNo & "/" & relTime, "POST", errorCode)
                                        Case 3
                                            'Farbtemperatur Absolut
                                            Dim temp As Integer = MyArray(30)
                                            Dim tempTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                tempTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/zones/" & globString & "/tuneablewhitecapability/settemperature/" & temp & "/" & tempTime, "POST", errorCode)
                                        Case 4
                                            'Farbtemperatur Relativ
                                            Dim tempRel As Integer = MyArray(30)
                                            Dim tempRelNo As String = ""
                                            Select Case tempRel
                                                Case 0
                                                    tempRelNo = "STOP"
                                                Case 1
                                                    tempRelNo = "UP"
                                                Case 2
                                                    tempRelNo = "DOWN"
                                            End Select
                                            Dim tempRelTime As Integer = MyArray(31)
                                            Command("/zones/" & globString & "/tuneablewhitecapability/" & tempRelNo & "/" & tempRelTime, "POST", errorCode)
                                        Case 5
                                            'Farbe(RGB)
                                            If gAuftrag.Anzahl = 3 Then
                                                Dim red As String = MyArray(30)
                                                Dim green As String = MyArray(31)
                                                Dim blue As String = MyArray(32)
                                                ' Zones get a color only when the job counts three
                                                ' words, and always with time 10. The device variant
                                                ' below sends with 50 and has no count check.
                                                Command("/zones/" & globString & "/rgblightingcapability/setcolor/[" & red & "," & green & "," & blue & "]/10", "POST", errorCode)
                                            End If
                                        Case 6
                                            'Motor Befehl
                                            Dim cmd As String = "NO"
                                            Dim no As Int16 = MyArray(30)
                                            cmd = getMotorCommand(no)
                                            Command("/zones/" & globString & "/motorcapability/move/" & cmd.ToUpper, "POST", errorCode)
                                        Case 7
                                            'Motor Relative Pos
                                            Dim no As Int16 = MyArray(30)
                                            ' Clamps to 0-100: 150 becomes 100, 99 stays 99, and 0
                                            ' or negatives become 0.
                                            If no > 99 Then no = 100 'Das gilt doch in %!?
                                            If no < 1 Then no = 0
                                            Command("/zones/" & globString & "/motorcapability/moveto/" & no.ToString, "POST", errorCode)
                                        Case 8
                                            'Lamelle Befehl
                                            Dim cmd As String = "NO"
                                            Dim no As Int16 = MyArray(30)
                                            cmd = getMotorCommand(no)
                                            Command("/zones/" & globString & "/tiltcapability/move/" & cmd, "POST", errorCode)
                                        Case 9
                                            'Lamelle relative pos
                                            Dim no As Int16 = MyArray(30)
                                            If no > 99 Then no = 100
                                            If no < 1 Then no = 0
                                            Command("/zones/" & globString & "/tiltcapability/moveto/" & no, "POST", errorCode)
                                    End Select

                                Case "Device"
                                    'Device
                                    Select Case gAuftrag.Datenbereich
                                        Case 0
                                            'Szene Absolut
                                            Dim sceneNo As Integer = MyArray(30)
                                            Dim sceneTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                sceneTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/devices/" & globString & "/scenecapability/callscene/" & sceneNo.ToString & "/" & sceneTime, "POST", errorCode)
                                        Case 1
                                            'Intensitätsabsolut
                                            Dim intens As Integer = MyArray(30)
                                            Dim intensTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                intensTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/devices/" & globString & "/lightingcapability/setintensity/" & intens.ToString & "/" & intensTime, "POST", errorCode)
                                        Case 2
                                            'Intensitätsrelativ
                                            Dim relative As Integer = MyArray(30)
                                            Dim relNo As String = ""
                                            Select Case relative
                                                Case 0
                                                    relNo = "STOP"
                                                Case 1
                                                    relNo = "UP"
                                                Case 2
                                                    relNo = "DOWN"
                                            End Select
                                            ' Devices take the relative time from the stored
                                            ' fading value as it is, without multiplying; the key
                                            ' exists because the block above adds it for area 2.
                                            Dim relTime As Integer = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich)
                                            Command("/devices/" & globString & "/lightingcapability/" & relNo & "/" & relTime, "POST", errorCode)
                                        Case 3
                                            'Farbtemperatur Absolut
                                            Dim temp As Integer = MyArray(30)
                                            Dim tempTime As Integer = 10
                                            If gAuftrag.Anzahl = 2 Then
                                                tempTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich) * 1000
                                            End If
                                            Command("/devices/" & globString & "/tuneablewhitecapability/settemperature/" & temp.ToString & "/" & tempTime, "POST", errorCode)
                                        Case 4
                                            'Farbtemperatur Relativ
                                            Dim tempRel As Integer = MyArray(30)
                                            Dim tempRelNo As String = ""
                                            Select Case tempRel
                                                Case 0
                                                    tempRelNo = "STOP"
                                                Case 1
                                                    tempRelNo = "UP"
                                                Case 2
                                                    tempRelNo = "DOWN"
                                            End Select
                                            Dim tempRelTime As Integer = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich)
                                            Command("/devices/" & globString & "/tuneablewhitecapability/" & tempRelNo & "/" & tempRelTime, "POST", errorCode)
                                        Case 5
                                            'Farbe(RGB)
                                            Dim red As String = MyArray(30)
                                            Dim green As String = MyArray(31)
                                            Dim blue As String = MyArray(32)
                                            Command("/devices/" & globString & "/rgblightingcapability/setcolor/[" & red & "," & green & "," & blue & "]/50", "POST", errorCode)
                                        Case 6
                                            'Motor Befehl
                                            Dim cmd As String = "NO"
                                            Dim no As Int16 = MyArray(30)
                                            cmd = getMotorCommand(no)
                                            Command("/devices/" & globString & "/motorcapability/move/" & cmd.ToUpper, "POST", errorCode)
                                        Case 7
                                            'Motor Relative Pos
                                            Dim no As Int16 = MyArray(30)
                                            If no > 99 Then no = 100 'Das gilt doch in %!?
                                            If no < 1 Then no = 0
                                            Command("/devices/" & globString & "/motorcapability/moveto/" & no.ToString, "POST", errorCode)
                                        Case 8
                                            'Lamelle
                                            Dim cmd As String = "NO"
                                            Dim no As Int16 = MyArray(30)
                                            cmd = getMotorCommand(no)
                                            Command("/devices/" & globString & "/tiltcapability/move/" & cmd, "POST", errorCode)
                                        Case 9
                                            'Lamelle relative pos
                                            Dim no As Int16 = MyArray(30)
                                            If no > 99 Then no = 100
                                            If no < 1 Then no = 0
                                            Command("/devices/" & globString & "/tiltcapability/moveto/" & no, "POST", errorCode)
                                        Case 11
                                            'Szene Text
                                            Dim sceneNo As Int16 = MyArray(30)
                                            Dim sceneTime As Int16 = 0
                                            If gAuftrag.Anzahl = 2 Then
                                                sceneTime = fadingDictionary.Item(globString & "_" & gAuftrag.Datenbereich)
                                            End If
                                            ' PUT rather than POST. The stored time (a Short, 0
                                            ' unless the count is two) comes before the scene
                                            ' number in the path.
                                            Command("/devices/" & globString & "/lightingcapability/scenedefinitions/" & sceneTime & "/" & sceneNo, "PUT", errorCode)
                                        ' The offset picks the word of the array image being
                                        ' written, counted from word 30. 0 scene, 1 scene time, 3
                                        ' intensity (words 33-34), 5 intensity time, 6 color
                                        ' temperature (words 36-37), 8 color-temperature time, 9
                                        ' color (words 39-41) and 12 color time. Offsets 80 and 83
                                        ' are motor and tilt commands. The host sends the value in
                                        ' MyArray from word 30 on.
                                        Case 12
                                            'Array-Variable
                                            Select Case gAuftrag.Offset
                                                Case 0
                                                    'Scene
                                                    Dim sceneNo As Integer = MyArray(30)
                                                    Dim sceneTime As Integer = 10

                                                    If fadingDictionary.ContainsKey(globString & "_" & 0) Then
                                                        ' Uses the scene time stored through offset 1, times
                                                        ' 1000, or 10 when none is stored yet.
                                                        sceneTime = fadingDictionary.Item(globString & "_" & 0) * 1000
                                                    End If

                                                    Command("/devices/" & globString & "/scenecapability/callscene/" & sceneNo.ToString & "/" & sceneTime, "POST", errorCode)


                                                ' Time offsets only store a time and send no
                                                ' request. A new time, or a change of a stored one,
                                                ' is reported done at once and ends the job.
                                                Case 1
                                                    'Zeit Szene (aktiv bei Schreibzugriff)
                                                    If fadingDictionary.ContainsKey(globString & "_" & 0) Then
                                                        'Compare Values
                                                        If fadingDictionary.Item(globString & "_" & 0) <> MyArray(30) Then
                                                            'Set new Value
                                                            fadingDictionary.Item(globString & "_" & 0) = MyArray(30)
                                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time [scene] set for id: " & globString, 0, MyArray)
                                                            End If
                                                            Return
                                                        End If
                                                    Else
                                                        'Add new entry
                                                        fadingDictionary.Add(globString & "_" & 0, MyArray(30))
                                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                        Return
                                                    End If

                                                Case 3
                                                    'set Intensity direct (0-100%)

                                                    Dim Value As Single = W2S(MyArray(30), MyArray(31))
                                                    Dim intensTime As Integer = 10
                                                    If fadingDictionary.ContainsKey(globString & "_" & 1) Then
                                                        intensTime = fadingDictionary.Item(globString & "_" & 1) * 1000

                                                    End If

                                                    ' Any comma that a comma-decimal culture puts into
                                                    ' the text is turned back into a dot for the path.
                                                    Command("/devices/" & globString & "/lightingcapability/setintensity/" & Value.ToString.Replace(",", ".") & "/" & intensTime, "POST", errorCode)

                                                    'Zeit Intensität (aktiv bei Schreibzugriff)
                                                Case 5
                                                    If fadingDictionary.ContainsKey(globString & "_" & 1) Then
                                                        If fadingDictionary.Item(globString & "_" & 1) <> MyArray(30) Then
                                                            'Set new Value
                                                            fadingDictionary.Item(globString & "_" & 1) = MyArray(30)
                                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time [intensity] set for id: " & globString, 0, MyArray)
                                                            End If
                                                            Return
                                                        End If
                                                    Else
                                                        If DebugMode Then
                                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time [intensity] set for id: " & globString, 0, MyArray)
                                                        End If
                                                        fadingDictionary.Add(globString & "_" & 1, MyArray(30))
                                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                        Return
                                                    End If


                                                Case 6
                                                    'set Temperature direct (0-10000)
                                                    Dim Value As Integer = W2L(MyArray(30), MyArray(31))
                                                    Dim ColorTime As Integer = 10
                                                    If fadingDictionary.ContainsKey(globString & "_" & 3) Then
                                                        ColorTime = fadingDictionary.Item(globString & "_" & 3) * 1000
                                                    End If

                                                    Command("/devices/" & globString & "/tuneablewhitecapability/settemperature/" & Value.ToString & "/" & ColorTime, "POST", errorCode)

                                                Case 8
                                                    'Zeit Lichtfarbe (aktiv bei Schreibzugriff)
                                                    If fadingDictionary.ContainsKey(globString & "_" & 3) Then
                                                        'Compare Values
                                                        If fadingDictionary.Item(globString & "_" & 3) <> MyArray(30) Then
                                                            'Set new Value
                                                            fadingDictionary.Item(globString & "_" & 3) = MyArray(30)
                                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time [TW] set for id: " & globString, 0, MyArray)
                                                            End If
                                                            Return
                                                        End If
                                                    Else
                                                        'Add new entry
                                                        fadingDictionary.Add(globString & "_" & 3, MyArray(30))
                                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                        Return
                                                    End If

                                                Case 9
                                                    ' Each color word is sent as its decimal text, with
                                                    ' the time stored through offset 12 times 1000, or
                                                    ' 10 when none is stored.
                                                    Dim red As String = MyArray(30).ToString
                                                    Dim green As String = MyArray(31).ToString
                                                    Dim blue As String = MyArray(32).ToString
                                                    Dim colorTime As Integer = 10
                                                    If fadingDictionary.ContainsKey(globString & "_" & 5) Then
                                                        colorTime = fadingDictionary.Item(globString & "_" & 5) * 1000
                                                    End If

                                                    Command("/devices/" & globString & "/rgblightingcapability/setcolor/[" & red & "," & green & "," & blue & "]/" & colorTime, "POST", errorCode)
                                                    'Zeit Farbe (aktiv bei Schreibzugriff)
                                                Case 12
                                                    If fadingDictionary.ContainsKey(globString & "_" & 5) Then
                                                        'Compare Values
                                                        If fadingDictionary.Item(globString & "_" & 5) <> MyArray(30) Then
                                                            'Set new Value
                                                            fadingDictionary.Item(globString & "_" & 5) = MyArray(30)
                                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "new fading time [RGB] set for id: " & globString, 0, MyArray)
                                                            End If
                                                            Return
                                                        End If
                                                    Else
                                                        'Add new entry
                                                        fadingDictionary.Add(globString & "_" & 5, MyArray(30))
                                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                        Return
                                                    End If


                                                    'Motor 
                                                Case 80
                                                    ' Offsets 80 and 83 send a motor or tilt command
                                                    ' built from word 30 by getMotorCommand.
                                                    Dim cmd As String = "NO"
                                                    Dim no As Int16 = MyArray(30)
                                                    cmd = getMotorCommand(no)
                                                    Command("/devices/" & globString & "/motorcapability/move/" & cmd.ToUpper, "POST", errorCode)

                                                    'Lamelle
                                                Case 83
                                                    Dim cmd As String = "NO"
                                                    Dim no As Int16 = MyArray(30)
                                                    cmd = getMotorCommand(no)
                                                    Command("/devices/" & globString & "/tiltcapability/move/" & cmd.ToUpper, "POST", errorCode)
                                                Case Else
                                                    ' Any other offset is treated as read-only: nothing
                                                    ' is sent and the job is reported done.
                                                    If DebugMode Then
                                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error: writing on a read only array item (offset:" & gAuftrag.Offset & ")", 0, MyArray)
                                                    End If
                                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            End Select
                                    End Select
                            End Select

                            'Nachricht ob Auftrag gelesen oder nicht erfolgreich verarbeitet!
                            If errorCode = 200 Then

                                ' Write jobs count as done on HTTP 200. Any other status is
                                ' reported with the text from GetHTTPErrorMessage and the status
                                ' as its code.
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Else
                                ErrorNumber = CShort(errorCode)
                                FehlerMeldung = GetHTTPErrorMessage(errorCode)
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, FehlerMeldung, ErrorNumber, MyArray)
                            End If
                    End Select
                Else
                    'Server not connected...
                    Dim retrycon As Boolean = True
                    If retrycon Then
                        ' The job itself is not carried out on this path. A successful reconnect
                        ' gives no callback, and a failed one is reported by Connect and again
                        ' below.
                        Connect(False, gAuftrag.ServerName, ErrorStatus)
                    Else
                        'Fehlermeldung...
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no connection to" & ": " & gAuftrag.ServerName, ErrorNumber, MyArray)
                    End If
                End If
            Else
                ' Reached only when no client object exists at all.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no connection to" & ": " & gAuftrag.ServerName, ErrorNumber, MyArray)
            End If

            If ErrorStatus Then
                ' Repeats the connect failure recorded during this job and then clears the error
                ' fields, so the next job starts clean.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error: " & FehlerMeldung, ErrorNumber, MyArray)
                ErrorStatus = False
                ErrorNumber = 0
                FehlerMeldung = ""
            End If
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Code 9000 carries the full exception text, including its stack trace, to the host.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.ToString & vbCrLf & ex.Message, 9000, MyArray)
        Finally
            ' Clearing Ergebnis reopens the gate that DRANETRA_Auftrag checks. This runs on every exit,
            ' including the early Returns after a stored fading time.
            IsRunning = False
            Ergebnis = ""
        End Try
    End Sub
#End Region


#End Region

    ''' <summary>
    ''' The body is empty; a call returns at once without effect.
    ''' </summary>
    Public Sub DRANETRA_Fehler(ByVal Anzahl As System.Int32, ByVal iVKKFehler() As Schnittstellen.DRANETRA_FehlerType)

    End Sub

    ''' <summary>
    ''' The body is empty; the Status array is returned unchanged.
    ''' </summary>
    Public Sub DRANETRA_IO(ByVal Anzahl As System.Int32, ByVal VKMRAT() As Schnittstellen.DRANETRA_RATType, ByRef Status() As Boolean)

    End Sub
End Class
End Namespace
