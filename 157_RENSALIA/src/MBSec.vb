Imports System.Web
Imports Honeywell.Isom.ThirdParty.IsomHelperLib

Public Class MBSec
    Dim ISOM As Honeywell.Isom.ThirdParty.IsomHelperLib.IsomHelper
    Dim IsomUriSession As String = "/ISOM/System/session/"
    Dim IsomUriSystemtime As String = "/ISOM/System/time"
    Dim IsomUriPartitionState As String = "/ISOM/AC/Partitions/state?q="
    Dim IsomUriGroupState As String = "/ISOM/AC/PMs/state?q="
    ''' <summary>
    ''' {0} takes a single id or a "first-last" range.
    ''' </summary>
    Dim IsomParameterNew As String = "(id=LIST({0}))"
    Dim Timer1 As System.Timers.Timer

    Public errorFlag As Boolean = False  'Errorcode =0  alles i.O.
    Public errornumber As Integer = 0    'Fehlercode wenn Errorcode gesetzt sind diverse Meldungen aufgetreten 

    Public connectDone As Boolean = False  'true wenn Connect Done ist!

    Dim lastMBSAnswer As String = ""        'letzte Message die über ISOM angekommen ist wird hier abgelegt 
    Dim aktivReleaseInAnswer As Boolean = False 'wenn "normal" dann false 

    Public Function doConnect(ByVal server As String, ByVal username As String, ByVal PW As String) As Boolean

        Dim retVal As Boolean = False 'erster Rückgabewert immer False, erst wenn alles fertig ist wird retval = rückgabeerfolg (connect) gesetzt

        Try
            'ISOM Initialisieren und verbinden 
            'Beim Aufbau der Verbindung darf es zu keiner Exceptioni kommen 
            ISOM = New Honeywell.Isom.ThirdParty.IsomHelperLib.IsomHelper

            ' The port is fixed at 443. An exception here returns False and writes a log line
            ' instead.
            retVal = ISOM.Connect(server, 443, username, PW)

            If retVal = True Then
                'wenn die Verbindung OK ist 
                'starten eines Timers, damit die Verbindung aufrecht bleibt. 
                Me.Timer1 = New System.Timers.Timer
                Me.Timer1.Interval = 9000
                Me.Timer1.Enabled = True
                AddHandler Timer1.Elapsed, AddressOf Me.Ping

                connectDone = True   'wenn der connect erfolgreich war, dann ist connect Done 

            End If

        Catch ex As Exception      'Exception 
            ' EXLog entries are put in front, so the newest line comes first.
            EXLog = Date.Now.ToLongTimeString & ": EX Connect - " & ex.ToString & vbCrLf & EXLog
            Return False
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Runs on a timer thread. All exceptions are dropped, so a broken connection never shows up
    ''' here.
    ''' </summary>
    Sub Ping()
        'Aufrechterhalten der Verbindung, bzw. Ping, wenn sich innerhalb der letzten 20 Sekunden nichts getan hat 

        Try

            ' The timer ticks every 9 seconds but sends GetTime only after more than 20 seconds
            ' without traffic, so an idle link is pinged after 20 to 29 seconds.
            If (Date.Now - ISOM.LastSent).TotalSeconds > 20 Then
                ISOM.GetTime()
            End If

        Catch ex As Exception
            'keine Exc. Ausgabe, wenn die Verbindung beendet ist bzw. verbraucht wird !
        End Try


    End Sub

    Public Sub Disconnect()
        'Verbindung zu den ISOM Server beenden 

        Try
            'Disconnect ISOM 
            ISOM.Disconnect()
            ' If ISOM.Disconnect throws or ISOM is Nothing, the timer and connectDone are reset
            ' in the Catch block.
            Me.Timer1.Enabled = False      'Timer beenden 
            connectDone = False            'Verbindung ist beendet 
        Catch ex As Exception
            'keine Exc. Ausgabe, wenn die Verbindung beendet ist bzw. verlohren wird !
            If Me.Timer1 IsNot Nothing Then Me.Timer1.Enabled = False
            connectDone = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns the words for the requested ids, or Nothing after all attempts failed. Datenbereich
    ''' 0 reads groups and 1 reads partitions.
    ''' </summary>
    Public Function DoWork(ByVal globalName As String, ByVal Datenbereich As Int16, ByVal Anzahl As Int16, ByVal Fehlertoleranz As Integer) As UInt16()
        'Abarbeitung der Aufträge und Umwandlung in Modbus 
        'Übergeben wird: 
        '        globalname ID PartitionState        1001
        '        Datenbereich =1  Partition state =0 Group state 

        Dim ret() As UInt16           'Return Werte 

        Try


            Dim anzahlFehlversuche As Int16 = 0     'wenn die Anzahl 0 ist, dann nur einmal, ansonsten so oft wie angegeben 
            Dim debug = False

            ' Without an active web socket nothing is requested and error 22 is set.
            If ISOM.IsWebSocketActive = True Then


                Do  'beginn Schleife
                    ' "<>" stays in the log when no answer arrived during this attempt.
                    lastMBSAnswer = "<>"    'letzten JSON String leeren 
                    aktivReleaseInAnswer = False  'immer false setzen aber auf true wenn das so erkannt wird 

                    Dim Temp As String = globalName         'kopieren des Names wenn Exception muss in der schleife nicht wieder das original zurok kopiert werden 

                    'überprüfen ob hinter dem Namen ein ";1234" steht, sollte nicht mehr verwendet werden 
                    If Temp.Contains(";") = True Then
                        Temp = Temp.Split(";")(0)
                    End If

                    'überprüfen ob der Auftrag als Debug gekennzeichnet ist und dann in der EXLog Ausgabe anzeigen 
                    If Temp.Contains("%%") = True Then
                        ' "%%" anywhere in the name switches on answer logging and is removed
                        ' before the id is used. debug stays on for all later attempts of this
                        ' call.
                        Temp = Temp.Replace("%%", "").Trim
                        debug = True
                    End If

                    If DebugModeDRANETRA = True Then
                        'zeichnen der Zeiten 
                        DebugTxt = "READ ID: " & Temp & " Anzahl: " & Anzahl & vbCrLf & DebugTxt
                    End If

                    ' Errors are reset for each attempt, so after a later successful attempt the
                    ' flags show only that attempt's item errors.
                    errornumber = 0    'Errorcode Reset 
                    errorFlag = False  'Error Reset 

                    ' Any Datenbereich other than 0 or 1 leaves ret as Nothing, so every attempt
                    ' fails and Nothing is returned.
                    Select Case Datenbereich   ' Abarbeitung partition State oder Group State
                        Case 0 'group state
                            ret = GroupState(Temp, Anzahl)
                        Case 1 'partition state
                            ret = PartitionState(Temp, Anzahl)
                    End Select

                    'wenn alles OK ist, dann die Schleife verlassen 
                    If ret IsNot Nothing Then
                        Exit Do
                    End If

                    'wenn eine EX geflogen ist, dann last Messag anzeigen 
                    If debug Then
                        ' Debug Information sammeln 
                        EXLog = "Error: last Answer  - " & lastMBSAnswer & vbCrLf & EXLog
                    End If

                    ' The loop runs at most Fehlertoleranz + 1 times: 0 gives one attempt, 2 gives
                    ' three. Only a Nothing result counts as a failed attempt.
                    anzahlFehlversuche += 1   'Erhöhen des Counters, des Abarbeitung des Auftrags 
                Loop Until anzahlFehlversuche > Fehlertoleranz   'immer bis die Anzahl der Fehler erreicht wurde 

                If debug And aktivReleaseInAnswer Then
                    'Ausgabe der Release Information 

                    ' Debug Information sammeln 
                    EXLog = "Release: last Answer  - " & lastMBSAnswer & vbCrLf & EXLog

                End If

                Return ret

            Else
                'im deiser Bearbeitungsroutinin den Lopp und den Try immer durchlaufen wollen, Fehlerausgabe 
                Me.errornumber = 22
                Me.errorFlag = True
                Return Nothing
            End If

        Catch ex As Exception
            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 1    
            EXLog = Date.Now.ToLongTimeString & ": EX doWork - " & ex.ToString & vbCrLf & EXLog
            ' errornumber is not reset on this path, for example when no connect has run yet, so
            ' it keeps its previous value.
            Me.errorFlag = True
            Return Nothing
        End Try


        'wenn die Verbindung nicht steht und keine Daten übernommen wurden!
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns Nothing on failure with error 5 set.
    ''' </summary>
    Private Function PartitionState(ByVal id As String, ByVal anzahl As Int16) As UInt16()
        'lesen eines SyncBodys mit der ID und Anzahl 
        'z. B. alle verfügbaren Partitions 1001 +48 

        Dim Antwort As String = ""            'Rückgabewert als String 
        Dim AntwortBytes As Byte()            'Rückgabewert als Byte() 

        Dim IdOriginal As String

        Try

            'Progammanfang
            Antwort = ""

            'ID Original verwenden, für weitere Bearbeitung 
            IdOriginal = id
            'ID um die Anzahl erweitern wenn Anzahl größer 3
            If anzahl > 3 Then
                ' id is a string here, so id + anzahl - 1 parses it as a number, and a non-numeric
                ' id throws and is logged as error 5. Example: id "1001" with anzahl 6 gives
                ' "1001-1002". With anzahl 3 or less only the one id is requested, which fills
                ' exactly one three-word block.
                id = id & "-" & (id + anzahl \ 3 - 1).ToString()              'ID updaten
            End If

            Dim encoded As String
            ' The whole filter is URL-encoded. Example: "(id=LIST(1001-1002))" before encoding.
            encoded = HttpUtility.UrlEncode(String.Format(IsomParameterNew, id))
            Dim uri As String = IsomUriPartitionState + encoded

            Dim Inhaltstyp As String = ""

            If ISOM.ExecSimple(ReqCmd.GET, "Get partition states", uri, Nothing, Inhaltstyp, AntwortBytes, True) Then

                'String Bearbeitung 
                'Byte() -> String übernehmen für Debug MSG und JSON to String
                Antwort = System.Text.Encoding.ASCII.GetString(AntwortBytes)  'Rohdaten zur Debug
                ' Kept for the debug and release logs in DoWork. The bytes are read as ASCII.
                lastMBSAnswer = Antwort

                'Umwandlung in JSONDaTA
                Dim myObjects As Array = JSONToVDF(Antwort, IdOriginal, anzahl)

                'daten abholen
                Return myObjects

            Else

                'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 5    
                EXLog = Date.Now.ToLongTimeString & ": ISOM Execute Partition failed - " & uri & vbCrLf & EXLog

                Me.errornumber = 5
                Me.errorFlag = True

            End If


        Catch ex As Exception
            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 5    
            EXLog = Date.Now.ToLongTimeString & ": EX Partition State - " & ex.ToString & vbCrLf & EXLog

            Me.errornumber = 5
            Me.errorFlag = True

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns a UInt16 array or Nothing. On failure error 7 is set.
    ''' </summary>
    Private Function GroupState(ByVal id As String, ByVal anzahl As Int16) As Object
        'lesen eines SyncBodys mit der ID und Anzahl 
        'z. B. alle verfügbaren Partitions 1001 +8 

        Dim Antwort As String = ""            'Rückgabewert als String 
        Dim AntwortBytes As Byte()            'Rückgabewert als Byte() 

        Dim IdOriginal As String

        Try

            'Progammanfang
            Antwort = ""

            'ID Original verwenden, für weitere Bearbeitung 
            IdOriginal = id
            'ID um die Anzahl erweitern wenn Anzahl größer 1
            If anzahl > 1 Then
                ' Groups take one word each, so any count above 1 becomes a range. Example: id
                ' "2001" with anzahl 8 gives "2001-2008". A non-numeric id throws and is logged as
                ' error 7.
                id = id & "-" & (id + anzahl - 1).ToString()              'ID updaten
            End If

            Dim encoded As String
            encoded = HttpUtility.UrlEncode(String.Format(IsomParameterNew, id))
            Dim uri As String = IsomUriGroupState + encoded

            Dim Inhaltstyp As String = ""

            If ISOM.ExecSimple(ReqCmd.GET, "Get group states", uri, Nothing, Inhaltstyp, AntwortBytes, True) Then

                'String Bearbeitung 
                'Byte() -> String übernehmen für Debug MSG und JSON to String
                Antwort = System.Text.Encoding.ASCII.GetString(AntwortBytes)  'Rohdaten zur Debug
                lastMBSAnswer = Antwort

                'Umwandlung in JSONDaTA
                Dim myObjects As Array = JSONToVDF(Antwort, IdOriginal, anzahl)

                'daten abholen
                Return myObjects

            Else

                'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 7    
                EXLog = Date.Now.ToLongTimeString & ": ISOM Execute Group failed - " & uri & vbCrLf & EXLog

                Me.errornumber = 7
                Me.errorFlag = True

            End If


        Catch ex As Exception
            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 7    
            EXLog = Date.Now.ToLongTimeString & ": EX Group State - " & ex.ToString & vbCrLf & EXLog

            Me.errornumber = 7
            Me.errorFlag = True

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' ID is the first requested id, and every word is placed relative to it.
    ''' </summary>
    Private Function JSONToVDF(ByVal JSONResult As String, ByVal ID As Integer, ByVal Anzahl As Int16) As UInt16()
        'Umwandlung des JSON Strings auf den Modbus 

        Try
            'JSON to Objekt umwandeln 

            Dim myObjects As Root = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Root)(JSONResult)

            ' A "states" list marks a group answer and is handled first. "state" is looked at only
            ' when "states" is absent. If neither is present, Nothing is returned without setting
            ' an error number.
            If myObjects.states IsNot Nothing Then
                Try
                    'Group State 
                    Dim Datenworte(Anzahl - 1) As UInt16
                    For Each group As State In myObjects.states
                        Try
                            ' Each group lands at word group.id - ID. A group outside 0 to Anzahl
                            ' - 1 throws and is logged as error 8, and the loop goes on with the
                            ' next group. Ids missing from the answer leave their word at 0.
                            Datenworte(group.id - ID) = GroupJSONtoWord(group)(0)
                        Catch ex As Exception
                            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 8    
                            EXLog = Date.Now.ToLongTimeString & ": EX JSONToVDF - " & ex.ToString & vbCrLf & EXLog
                            Me.errornumber = 8
                            Me.errorFlag = True
                        End Try

                    Next
                    ' The array is returned even when single items failed, so the caller can get
                    ' data while errorFlag and errornumber are set, and DoWork stops retrying.
                    Return Datenworte
                Catch ex As Exception
                    'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 9  
                    EXLog = Date.Now.ToLongTimeString & ": EX JSONToVDF - " & ex.ToString & vbCrLf & EXLog
                    Me.errornumber = 9
                    Me.errorFlag = True
                End Try

            End If

            If myObjects.state IsNot Nothing Then
                Try
                    'Partition state 
                    Dim Datenworte(Anzahl - 1) As UInt16
                    ' Anzahl counts 16-bit words, not partitions. Each partition fills three words
                    ' starting at (id - ID) * 3. Example: ID 1001 with Anzahl 6 puts partition
                    ' 1001 in words 0 to 2 and partition 1002 in words 3 to 5. A partition whose
                    ' block falls past the array throws and is logged as error 10, while the other
                    ' partitions are still filled.
                    For Each Partition As State In myObjects.state
                        Try
                            'addieren der Wert um die Daten zu erhalten 
                            Datenworte((Partition.id - ID) * 3) = PartitionJSONtoWord(Partition)(0)
                            ' This line and the next call PartitionJSONtoWord again and rebuild
                            ' the whole block each time, so it runs three times per partition and
                            ' any field error is logged three times.
                            Datenworte((Partition.id - ID) * 3 + 1) = PartitionJSONtoWord(Partition)(1)
                            ' Element 2 of the returned array is always 0, so the third word of
                            ' every partition block stays 0.
                            Datenworte((Partition.id - ID) * 3 + 2) = PartitionJSONtoWord(Partition)(2)
                        Catch ex As Exception
                            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 10 
                            EXLog = Date.Now.ToLongTimeString & ": EX JSONToVDF - " & ex.ToString & vbCrLf & EXLog
                            Me.errornumber = 10
                            Me.errorFlag = True
                        End Try

                    Next
                    Return Datenworte
                Catch ex As Exception
                    'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 11 
                    EXLog = Date.Now.ToLongTimeString & ": EX JSONToVDF - " & ex.ToString & vbCrLf & EXLog

                    Me.errornumber = 11
                    Me.errorFlag = True
                End Try

            End If

        Catch ex As Exception
            'Fehler in der INIT Phase der ISOM Komponenten ISOM Komponenten Fehler 12 
            EXLog = Date.Now.ToLongTimeString & ": EX JSONToVDF - " & ex.ToString & vbCrLf & EXLog

            Me.errornumber = 12
            Me.errorFlag = True
        End Try

        Return Nothing

    End Function

    Private Function PartitionJSONtoWord(ByVal Partition As State) As UInt16()
        'Abarbeitung des Partitions States 

        Dim ret(4) As UInt16

        Try
            ' If alarmState is absent, bits 1 to 64 stay 0 and no error is set.
            If Partition.alarmState IsNot Nothing Then

                ' Bits mark the quiet condition ("off" or "normal"), so a cleared bit means either
                ' an active condition or a missing field. With every alarm part "off", ret(1) gets
                ' 1+2+4+8+16+32+64 = 127.
                If Partition.alarmState.state = "off" Then
                    ret(1) = ret(1) + 1    'Not in Alarm
                Else
                    ' aktivReleaseInAnswer only makes DoWork log the last answer when debug is on.
                    ' "always" never sets it.
                    aktivReleaseInAnswer = True 'jetzt ist ein release aktiv wenns auf normal wechselt ist das die Rückstellung 
                End If

                If Partition.alarmState.fire = "off" Then
                    ret(1) = ret(1) + 2    'Brand
                Else
                    aktivReleaseInAnswer = True
                End If

                If Partition.alarmState.panic = "off" Then
                    ret(1) = ret(1) + 4    'Überfall
                Else
                    aktivReleaseInAnswer = True
                End If

                If Partition.alarmState.intruder = "off" Then
                    ret(1) = ret(1) + 8    'Einbruch
                Else
                    aktivReleaseInAnswer = True
                End If

                If Partition.alarmState.tamper = "off" Then
                    ret(1) = ret(1) + 16   'Manipulation
                Else
                    aktivReleaseInAnswer = True
                End If

                If Partition.alarmState.technical = "off" Then
                    ret(1) = ret(1) + 32   'technischer Alarm
                Else
                    aktivReleaseInAnswer = True
                End If

                If Partition.alarmState.always = "off" Then
                    ret(1) = ret(1) + 64   'Always Alarm
                End If

            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 50
            Me.errorFlag = True
        End Try

        ' Each block has its own Try, so a missing troubleState (error 51) skips only bits 128 to
        ' 2048 and the later blocks still run. errornumber keeps the last error that happened.
        Try

            If Partition.troubleState.state = "normal" Then
                ret(1) = ret(1) + 128   'no trouble condition
            End If

            If Partition.troubleState.informational = "off" Then
                ret(1) = ret(1) + 256   'informational warning
            End If

            If Partition.troubleState.preventPartSet = "off" Then
                ret(1) = ret(1) + 512   'FehlerTeilscharfschalten
            End If

            If Partition.troubleState.preventPartSetNight = "off" Then
                ret(1) = ret(1) + 1024  'FehlerTeilscharfnachtschalten
            End If

            If Partition.troubleState.preventFullSet = "off" Then
                ret(1) = ret(1) + 2048  'FehlerScharfschalten
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 51
            Me.errorFlag = True
        End Try

        Try

            If Partition.releasesState.state = "normal" Then
                ret(1) = ret(1) + 4096   'not released
            Else
                aktivReleaseInAnswer = True
            End If

            If Partition.releasesState.informational = "off" Then
                ret(1) = ret(1) + 8192   'info:not released
            End If

            If Partition.releasesState.preventUnset = "off" Then
                ret(1) = ret(1) + 16384  'release when was been unset
            End If

            If Partition.releasesState.preventPartSet = "off" Then
                ' Bit 32768 is the top bit of ret(1). Each bit is added at most once, so all
                ' sixteen give 65535 and the sum stays in UInt16 range. The release bits continue
                ' in ret(2) at 1 and 2.
                ret(1) = ret(1) + 32768  ' release when was been part set
            End If
            If Partition.releasesState.preventPartSetNight = "off" Then
                ret(2) = ret(2) + 1    ' info: release when was been part night set
            End If

            If Partition.releasesState.preventFullSet = "off" Then
                ret(2) = ret(2) + 2    ' is in Set when preventFullSet is off, else is in part set or paart night set
            End If

        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 52
            Me.errorFlag = True
        End Try

        Try

            If Partition.omitState.state = "unOmit" Then
                ret(2) = ret(2) + 4    'state um zu wissen ob Omit aktiv ist. Sonnst wäre die gesammte Partition in Omit 
            End If

            If Partition.bypassState.state = "normal" Then
                ret(2) = ret(2) + 8    'Partitionsbypass not aktiv Bit einfügen 
            End If

            If Partition.readyState.readyForPartSet = "off" Then
                ret(2) = ret(2) + 16   'State for Partitionsbereit  Bit einfügen wenn Partition Bereit ist Part ist wird in Group abgeprüft 
            End If

            If Partition.readyState.readyForPartSetNight = "off" Then
                ret(2) = ret(2) + 32   'State for Partitionsbereit  Bit einfügen wenn Partition Bereit ist Part ist wird in Group abgeprüft 
            End If

            If Partition.readyState.readyForFullSet = "off" Then
                ret(2) = ret(2) + 64   'State for Partitionsbereit  Bit einfügen wenn Partition Bereit ist Part ist wird in Group abgeprüft 
            End If

            If Partition.readyState.readyForUnset = "off" Then
                ret(2) = ret(2) + 128   'State for Partitionsbereit  Bit einfügen wenn Partition Bereit ist Part ist wird in Group abgeprüft 
            End If

        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 53
            Me.errorFlag = True
        End Try

        Try

            ' At most one of bits 256 to 8192 is set. Any other setState value leaves them all 0.
            Select Case Partition.setState.state
                Case "unSet"
                    'unset 
                    ret(2) = ret(2) + 256
                Case "partSet"
                    'partSet 
                    ret(2) = ret(2) + 512
                Case "partSetInstant"
                    'partSetInstant 
                    ret(2) = ret(2) + 1024
                Case "partSetNight"
                    'partSetNight 
                    ret(2) = ret(2) + 2048
                Case "fullSet"
                    'fullSet 
                    ret(2) = ret(2) + 4096
                Case "FullSetMax"
                    'FullSetMax 
                    ret(2) = ret(2) + 8192
            End Select

        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 54
            Me.errorFlag = True
        End Try

        Try

            If Partition.testState.maintenance = "off" Then
                ret(2) = ret(2) + 16384   'no maintanance on 
            End If

            If Partition.testState.walk = "off" Then
                ret(2) = ret(2) + 32768   ' no Walk Aktive 
            End If

        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX PartitionJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 56
            Me.errorFlag = True
        End Try

        ' Only ret(1) and ret(2) carry bits. ret(3) is never set, so the third word returned is
        ' always 0, and ret(0) is unused.
        Return {ret(1), ret(2), ret(3), 0}
    End Function

    Private Function GroupJSONtoWord(ByVal Group As State) As UInt16()

        'Abarbeitung des GruppenStates 
        Dim ret As UInt16

        Try
            ' Group word layout: bits 1, 2, 4 and 8 for alarm, trouble, release and bypass, bits
            ' 16 to 128 unused, and one of 256 to 4096 for the omit state. Only element 0 of the
            ' returned array is used.
            If Group.alarmState.state = "off" Then
                ret = ret + 1    'Not in Alarm
            Else
                aktivReleaseInAnswer = True 'jetzt ist ein release aktiv wenns auf normal wechselt ist das die Rückstellung 
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX GroupJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 70
            Me.errorFlag = True
        End Try

        Try

            If Group.troubleState.state = "normal" Then
                ret = ret + 2    'no trouble condition
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX GroupJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 71
            Me.errorFlag = True
        End Try

        Try

            If Group.releaseState.state = "normal" Then
                ret = ret + 4    ' not released 
            Else
                aktivReleaseInAnswer = True
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX GroupJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 72
            Me.errorFlag = True
        End Try

        Try

            If Group.bypassState.state = "normal" Then
                ret = ret + 8    ' no bypass aktive 
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX GroupJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 73
            Me.errorFlag = True
        End Try

        Try

            Select Case Group.omitState.state
                Case "unOmit"
                    'not omit
                    ret = ret + 256
                Case "omitWhenUnset"
                    'omit when unset
                    ret = ret + 512
                Case "omitWhenUnsetOrPartSet"
                    'omit when unset or part set 
                    ret = ret + 1024
                Case "omitWhenFullSet"
                    'omit when full set
                    ret = ret + 2048
                Case "always"
                    'omit always
                    ret = ret + 4096

            End Select

        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX GroupJSONtoWord - " & ex.ToString & vbCrLf & EXLog
            Me.errornumber = 74
            Me.errorFlag = True
        End Try

        Return {ret, 0, 0, 0}
    End Function

End Class

''' <summary>
''' Filled by Newtonsoft.Json from the alarm part of a partition state. Each property holds a text
''' that PartitionJSONtoWord compares with "off".
''' </summary>
Public Class AlarmState

    'Alle States um zu wissen, welche States eine Partition haben kann 

    Public Property state As String
    Public Property fire As String
    Public Property panic As String
    Public Property intruder As String
    Public Property tamper As String
    Public Property technical As String
    Public Property always As String
End Class

''' <summary>
''' Compared with "normal" for state and "off" for the rest. Only "normal"/"off" sets the matching
''' bit.
''' </summary>
Public Class TroubleState
    Public Property state As String
    Public Property informational As String
    Public Property preventPartSet As String
    Public Property preventPartSetNight As String
    Public Property preventFullSet As String
End Class
