' Runs LED, screen power, display brightness and reset commands through the SUSI.DLL functions, as
' a channel driver behind the iDRANETRA_Type interface. The host sets HostCallBack, calls
' DRANETRA_INIT once to start SUSI and cache the LED count and brightness range, and then hands in
' one job at a time through DRANETRA_Auftrag. That method copies the job's header words from
' iVKKDat into gAuftrag and MyArray and calls GoForGold, which picks the SUSICommand from the
' Datenbereich word. Job type 2 reads a value into MyArray(30), and job type 3 writes
' gAuftrag.Daten(0). A job that completes is returned through DRANETRA_AuftragFertig with MyArray,
' while debug messages and errors go through DRANETRA_Fehler on the same callback object. The
' flags BinNochDran and IsRunning keep a second job from starting while one is still inside these
' methods, and DRANETRA_Beenden shuts SUSI down.
Option Explicit On 

Imports System.Threading
Imports DRANETRA_83.SUSI

''' <summary>
''' Values run from 0 for SingleLED to 9 for BrightnessStepping, in declaration order. The job's
''' Datenbereich word is cast to this enum, so a job word 23 of 3 selects DisplayBrightness.
''' </summary>
Public Enum SUSICommand As Integer
    SingleLED
    DisplayOn
    DisplayOff
    DisplayBrightness
    SWReset
    HWReset
    LEDCount
    BrightnessMin
    BrightnessMax
    BrightnessStepping
End Enum

''' <summary>
''' Holds exactly one job at a time in gAuftrag and MyArray, so an instance serves a single channel.
''' That channel's number, m_KanalNR, is set in DRANETRA_INIT and sent with every callback.
''' </summary>
Public Class DRANETRA_Type
Implements Schnittstellen.iDRANETRA_Type

''' <summary>
''' Returned unchanged by DRANETRA_Version.
''' </summary>
Private Const Version As String = "V1.0.0 VTP-SUSI IO"

'--------------------------------------------------------------------------
Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

''' <summary>
''' Word buffer of 301 entries (0 to 300) that is handed to the host on every callback. Words 0 to
''' 29 mirror the job header and word 30 carries a read result. Write jobs copy all of iVKKDat in,
''' so iVKKDat may hold at most 301 words.
''' </summary>
Private MyArray(300) As Short
''' <summary>
''' Number of the job in progress, passed back with DRANETRA_AuftragFertig.
''' </summary>
Private m_AuftragNR As Short
''' <summary>
''' Channel number set in DRANETRA_INIT and sent as the first argument of every callback.
''' </summary>
Private m_KanalNR As Short

''' <summary>
''' Result of the most recent SUSI call. It is shared by all methods and overwritten at each step,
''' so it only means something right after the call that set it.
''' </summary>
Dim _status As Boolean
Dim _ledCount As Integer
''' <summary>
''' The brightness range is cached by DRANETRA_INIT. Each read of BrightnessMin, BrightnessMax or
''' BrightnessStepping refreshes all three fields, since they all come from one SusiVCGetBrightRange
''' call.
''' </summary>
Dim _brightnessMin As Byte
Dim _brightnessMax As Byte
Dim _brightnessStepping As Byte

Dim z1 As Integer

Dim Ergebnis As String

Dim gsServerName As String
Dim gsTopicName As String
Dim gsGlobalName As String
''' <summary>
''' The job in progress. DRANETRA_Auftrag fills it and GoForGold reads it, so each new job
''' overwrites the previous one.
''' </summary>
Dim gAuftrag As Auftrag_Structure

Dim HT As New Hashtable()
' Hashtable zur Datenablage

Structure Auftrag_Structure
    Dim GR As Short           '    Grundplatz
    Dim PV As Short           '    Prozessvariable
    ''' <summary>
    ''' Used as the LED index for SingleLED reads and writes (job word 24).
    ''' </summary>
    Dim Offset As Short
    Dim Anzahl As Short       '    Anzahl der Datenelemente
    Dim VarTyp As Short               'Variablentyp
    Dim AuffrischModus As Short
    ''' <summary>
    ''' Holds the SUSICommand number taken from job word 23.
    ''' </summary>
    Dim Datenbereich As Short
    Dim Station As Short
    Dim VarZeit As Short      '10 msec Einheiten
    Dim ServerName As String
    Dim TopicName As String
    Dim GlobalName As String
    ''' <summary>
    ''' 2 means read and 3 means write. Any other value runs no SUSI call but still reaches the
    ''' completion report.
    ''' </summary>
    Public Auftragstyp As Short
    ''' <summary>
    ''' Sized to 257 entries by DRANETRA_INIT. Write jobs fill entries 0 to 255, but GoForGold only
    ''' uses Daten(0), as the value to write.
    ''' </summary>
    Public Daten() As Short
End Structure


'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
' Struktrue zur Referenz-Verwaltung
'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
Structure struct_Data_ID

    Public ID As Integer                  ' REFERENZ - Nummer
    Public Neu_eingetroffen As Boolean
    Public GR As Integer                  ' Grundplatznummer 
    Public PV As Integer                  ' PV-Platznummer 
    Public Anzahl As Integer
    Public Typ As Integer                 ' Typ des Arrays ( Byte, Word, Integer, ) 
    Public Name As String                 ' Systemvariable 
    Public Datenbereich As Integer        ' IO, Merker, .... 
    Public Offset As Integer
    Public Data() As Byte
End Structure

Dim RefNR As Short            ' Nummer des Auftrags
Dim GlbAnzahl As Short
''' <summary>
''' Set from bit 0 of init word 19 and then replaced by word 29 of each job. While it is False, no
''' DRANETRA_Fehler call is made except the one in the catch of GoForGold.
''' </summary>
Dim DebugMode As Boolean
''' <summary>
''' Guard inside GoForGold. While it is set, a call does nothing and sends no completion.
''' </summary>
Dim IsRunning As Boolean
''' <summary>
''' Guard inside DRANETRA_Auftrag. While it is set, an incoming job is dropped without any callback.
''' </summary>
Dim BinNochDran As Boolean

Dim EVENT_THREAD As System.Threading.Thread
Dim EVENT_THREAD_beenden As Boolean = False

'--------------------------------------------------------------------------


Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack

    Get
        HostCallBack = m_DRANETRA_Status
    End Get

    Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
        ' Must be assigned before DRANETRA_INIT runs with debug on and before any job, since every
        ' completion and message goes through this object.
        m_DRANETRA_Status = Value
    End Set

End Property


ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version

    Get
        DRANETRA_Version = Version
    End Get

End Property


''' <summary>
''' Records the channel, reads the debug bit, starts SUSI and caches the LED count and brightness
''' range. Failures are only reported in debug mode and exceptions are swallowed, so the host gets
''' no error result from this call.
''' </summary>
Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
    Try
        m_KanalNR = KanalNR
        ' Only bit 0 counts. A value of 3 turns debug on and 2 does not. A True from an earlier
        ' call is not cleared here.
        If (iVKKInit(19) And &H1S) = 1 Then
            DebugMode = True
        End If

        ' iVKKInit is passed ByRef, so the host sees word 9 set to 0 after this call.
        iVKKInit(9) = 0
        ' Both guards start cleared so that the first job can run.
        IsRunning = False
        BinNochDran = False

        ' Gives Daten 257 entries (0 to 256) so that the 256-word payload copy in DRANETRA_Auftrag
        ' fits. Without this call, a write job's copy has no target array.
        ReDim gAuftrag.Daten(256)

        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0S, MyArray)
        End If

        ' If SusiDllInit fails, no LED or display query follows, and the cached count and range
        ' keep their earlier values (zero on the first call).
        _status = SusiDllInit()
        If (_status = True) Then
            ' SusiLEDAvailable returns a three-way code: -1 for a failed query, 0 for no LED
            ' support, and 1 for available. Any other value matches no case and is ignored.
            Select Case SusiLEDAvailable
                Case -1
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiLEDAvailable() " + GetStatusString(False), 0S, MyArray)
                    End If
                Case 0
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI LED Not Supported!", 0S, MyArray)
                    End If
                Case 1
                    ' The quantity is kept in _ledCount. LEDCount read jobs query SUSI again
                    ' instead of using this cache.
                    _status = SusiLEDGetQuantity(_ledCount)
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiLEDGetQuantity() " + GetStatusString(_status), 0S, MyArray)
                    End If
            End Select

            If SusiVCAvailable Then
                ' The three ByRef Byte arguments are filled directly into the cached range fields.
                _status = SusiVCGetBrightRange(_brightnessMin, _brightnessMax, _brightnessStepping)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiVCGetBrightRange() " + GetStatusString(_status), 0S, MyArray)
                End If
            Else
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC-Driver Not Available", 0S, MyArray)
                End If
            End If
        Else
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI Init " + GetStatusString(_status), 0S, MyArray)
            End If
        End If

    Catch ex As Exception
        ' Any exception, including one from an unset callback, ends the initialization silently at
        ' the step where it occurred.
        Dim sTmp As String = ex.ToString
        sTmp = sTmp
    End Try

End Sub

''' <summary>
''' Turns a SUSI Boolean result into the OK or Failed suffix used in debug messages.
''' </summary>
Private Function GetStatusString(ByVal status As Boolean) As String
    If status Then
        Return "OK"
    Else
        Return "Failed"
    End If
End Function

''' <summary>
''' Stops SUSI and reports the result before DebugMode is cleared, so that the last message still
''' goes out when debug was on. Exceptions are swallowed.
''' </summary>
Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
    Try
        _status = SusiDllUnInit()
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI UnInit " + GetStatusString(_status), 0S, MyArray)
        End If

        EVENT_THREAD_beenden = True
        DebugMode = False

    Catch
    End Try
End Sub

''' <summary>
''' Accepts one job. If a job is still inside this method, the call returns at once and the new job
''' is lost. Otherwise it loads the header into gAuftrag, copies words into MyArray and runs
''' GoForGold synchronously, so the completion callback fires before this method returns.
''' </summary>
Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
    Dim iCount As Short

    Try

        If BinNochDran Then
            Exit Sub
        End If

        ' Cleared again on both the normal path and the exception path below, so a job that throws
        ' does not lock out later ones.
        BinNochDran = True

        If Ergebnis = "" Then
            m_AuftragNR = AuftragNR

            ' Job word layout: 1 is the job type, 13 GR, 14 PV, 15 VarTyp, 22 Station, 23 the
            ' command, 24 the offset or LED index, 25 Anzahl, 29 the debug switch, and 30 onward
            ' the payload.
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

            ' Debug output is decided per job and replaces the setting from DRANETRA_INIT.
            If iVKKDat(29) <> 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            Select Case gAuftrag.Auftragstyp
                Case 2
                    ' Lesen
                    For iCount = 0 To 29
                        ' Only header words 0 to 29 are copied. Word 30 and above keep what the
                        ' previous job left until GoForGold sets word 30.
                        MyArray(iCount) = iVKKDat(iCount)
                    Next
                Case 3
                    ' Schreiben
                    For iCount = 0 To UBound(iVKKDat)
                        ' Copies every word of iVKKDat, header and payload, so the completion
                        ' callback echoes the written data back to the host.
                        MyArray(iCount) = iVKKDat(iCount)
                    Next

                    ' Payload words 30 to 285 go to Daten(0) to Daten(255). iVKKDat needs at
                    ' least 286 words, or Array.Copy throws and the catch swallows it.
                    System.Array.Copy(iVKKDat, 30, gAuftrag.Daten, 0, 256)
                Case Else
                    'bleibt zuruck!!!
            End Select

            ' Reached only when the copies above did not throw. An exception skips this call, and
            ' the job then gets no completion callback.
            GoForGold()
        End If

        BinNochDran = False

    Catch ex As Exception
        BinNochDran = False
    End Try

End Sub

''' <summary>
''' Counts calls to GoForGold.
''' </summary>
Private m_Zaehler As Integer
''' <summary>
''' Executes the current gAuftrag against SUSI and ends with DRANETRA_AuftragFertig unless something
''' throws. A read that fails or is write-only leaves MyArray(30) with its previous value,
''' except for display on and off.
''' </summary>
Sub GoForGold()

    Dim LedIndex As Integer
    Dim LedState As Integer
    Dim LedIndex_Read As Integer
    Dim LedState_Read As Integer

    Dim myLEDCommand As SUSICommand
    Dim returnCode As Integer

    Dim BrightnessState As Byte
    Dim BrightnessLevel As Byte

    Try

        m_Zaehler += 1
        ' Wraps the counter: 10000 becomes 10001 and is then reset to 0 at once, so the value
        ' stays between 0 and 10000.
        If m_Zaehler > 10000 Then m_Zaehler = 0

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''  Timer läuft und IO-Aufträge werden abgebarbeitet 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        If IsRunning = False Then 'Damit nicht alles x-mal ausgelesen wird!

            ' Blocks a nested run while a job is in progress. It is cleared at the end of this
            ' block and in the catch.
            IsRunning = True


            ' Job type 2 reads into MyArray(30) and job type 3 writes. Any other type falls
            ' through to the echo and the completion report without calling SUSI.
            Select Case gAuftrag.Auftragstyp
                ' read LED or VC value
                Case 2
                    ' The command number is cast without a range check, so a value outside 0 to 9
                    ' lands in Case Else.
                    Select Case CType(gAuftrag.Datenbereich, SUSICommand)

                        Case SUSICommand.SingleLED
                            LedIndex_Read = gAuftrag.Offset
                            ' LED support is checked again on every read. An LED read works only
                            ' if SusiLEDAvailable returns 1 now, whatever DRANETRA_INIT saw.
                            returnCode = SusiLEDAvailable

                            Select Case returnCode
                                Case -1
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiLEDAvailable() " + GetStatusString(False), 0S, MyArray)
                                    End If
                                Case 0
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI LED Not Supported!", 0S, MyArray)
                                    End If
                                Case 1
                                    _status = SusiLEDGetSingle(LedIndex_Read, LedState_Read)
                                    If _status Then
                                        MyArray(30) = LedState_Read
                                        If DebugMode Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get LED#" + LedIndex_Read.ToString + "=" + LedState_Read.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                        End If
                                    Else
                                        If DebugMode Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get LED#" + LedIndex_Read.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                        End If
                                    End If
                            End Select

                        Case SUSICommand.DisplayOn
                            ' Screen on and off cannot be read back, so the result word is set to
                            ' 0 instead of keeping the previous value.
                            MyArray(30) = 0
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write-Only Command!", 0S, MyArray)
                            End If

                        Case SUSICommand.DisplayOff
                            MyArray(30) = 0
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write-Only Command!", 0S, MyArray)
                            End If

                        Case SUSICommand.DisplayBrightness
                            _status = SusiVCAvailable
                            If _status Then
                                _status = SusiVCGetBright(BrightnessState)
                                If _status Then
                                    ' The Byte brightness widens into the Short result word
                                    ' without loss.
                                    MyArray(30) = BrightnessState
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Display Brightness=" + BrightnessState.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                Else
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Display Brightness " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        ' Reading either reset command only logs in debug mode and leaves
                        ' MyArray(30) as it was.
                        Case SUSICommand.SWReset
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write-Only Command!", 0S, MyArray)
                            End If

                        Case SUSICommand.HWReset
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write-Only Command!", 0S, MyArray)
                            End If

                        Case SUSICommand.LEDCount
                            ' Queries the LED quantity again instead of using _ledCount from
                            ' DRANETRA_INIT.
                            returnCode = SusiLEDAvailable
                            Select Case returnCode
                                Case -1
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiLEDAvailable() " + GetStatusString(False), 0S, MyArray)
                                    End If
                                Case 0
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI LED Not Supported!", 0S, MyArray)
                                    End If
                                Case 1
                                    Dim maxLedCount As Integer
                                    _status = SusiLEDGetQuantity(maxLedCount)
                                    If _status Then
                                        MyArray(30) = maxLedCount
                                        If DebugMode Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get LED-Count=" + maxLedCount.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                        End If
                                    Else
                                        If DebugMode Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get LED-Count " + GetStatusString(_status), 0S, MyArray)
                                        End If
                                    End If
                            End Select

                        Case SUSICommand.BrightnessMin
                            _status = SusiVCAvailable
                            If _status Then
                                ' Re-queries the range instead of using the cache from
                                ' DRANETRA_INIT, which also refreshes the cached maximum and
                                ' stepping.
                                _status = SusiVCGetBrightRange(_brightnessMin, _brightnessMax, _brightnessStepping)
                                If _status Then
                                    MyArray(30) = _brightnessMin
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Minimum Display Brightness=" + _brightnessMin.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                Else
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Minimum Display Brightness " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case SUSICommand.BrightnessMax
                            _status = SusiVCAvailable
                            If _status Then
                                ' The same range query as for the minimum; only the reported field
                                ' differs.
                                _status = SusiVCGetBrightRange(_brightnessMin, _brightnessMax, _brightnessStepping)
                                If _status Then
                                    MyArray(30) = _brightnessMax
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Maximum Display Brightness=" + _brightnessMax.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                Else
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Maximum Display Brightness " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case SUSICommand.BrightnessStepping
                            _status = SusiVCAvailable
                            If _status Then
                                ' The same range query again; here the stepping is reported.
                                _status = SusiVCGetBrightRange(_brightnessMin, _brightnessMax, _brightnessStepping)
                                If _status Then
                                    MyArray(30) = _brightnessStepping
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Display Brightness Stepping=" + _brightnessStepping.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                Else
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Get Display Brightness Stepping " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case Else
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknown SUSI Command!", 0S, MyArray)
                            End If
                    End Select

                Case 3
                    ' Write jobs use the same command numbers as reads, but each command takes its
                    ' own branch below.
                    myLEDCommand = CType(gAuftrag.Datenbereich, SUSICommand)
                    ' Payload word 0 (job word 30) is the value for every write command, whether
                    ' it is an LED state, a screen switch or a brightness level.
                    LedState = gAuftrag.Daten(0)

                    Select Case myLEDCommand

                        Case SUSICommand.SingleLED
                            LedIndex = gAuftrag.Offset
                            returnCode = SusiLEDAvailable()

                            Select Case returnCode

                                Case -1
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SusiLEDAvailable() " + GetStatusString(False), 0S, MyArray)
                                    End If

                                Case 0
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI LED Not Supported!", 0S, MyArray)
                                    End If

                                Case 1
                                    ' Example: job word 24 = 3 and word 30 = 1 lead to
                                    ' SusiLEDSetSingle(3, 1).
                                    _status = SusiLEDSetSingle(LedIndex, LedState)
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Set LED#" + LedIndex.ToString + "=" + LedState.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                    End If

                            End Select


                        Case SUSICommand.DisplayOn
                            _status = SusiVCAvailable()
                            If _status Then
                                ' The Integer is converted to Boolean, so only a nonzero payload
                                ' switches the screen on. A payload of 0 does nothing and logs
                                ' nothing.
                                If LedState Then
                                    ' Blocks for 500 ms before switching. Because GoForGold runs
                                    ' inside DRANETRA_Auftrag, the host's call is held up for that
                                    ' long too.
                                    Threading.Thread.Sleep(500)
                                    _status = SusiVCScreenOn()
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Screen On " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case SUSICommand.DisplayOff
                            _status = SusiVCAvailable()
                            If _status Then
                                ' Switching off also needs a nonzero payload. Writing 0 to
                                ' DisplayOff leaves the screen unchanged.
                                If LedState Then
                                    Threading.Thread.Sleep(500)
                                    _status = SusiVCScreenOff()
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Screen Off " + GetStatusString(_status), 0S, MyArray)
                                    End If
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case SUSICommand.DisplayBrightness

                            _status = SusiVCAvailable
                            If _status Then
                                ' Clamps the Short payload to the Byte range before the call: 300
                                ' becomes 255, -5 becomes 0, and 128 passes unchanged. The range
                                ' cached from SusiVCGetBrightRange is not applied here.
                                If LedState >= 0 AndAlso LedState <= 255 Then
                                    BrightnessLevel = CType(LedState, Byte)
                                Else
                                    If LedState < 0 Then
                                        BrightnessLevel = 0
                                    Else
                                        If LedState > 255 Then
                                            BrightnessLevel = 255
                                        End If
                                    End If
                                End If
                                _status = SusiVCSetBright(BrightnessLevel)
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Set Display Brightness=" + BrightnessLevel.ToString + " " + GetStatusString(_status), 0S, MyArray)
                                End If
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI VC Not Supported!", 0S, MyArray)
                                End If
                            End If

                        Case SUSICommand.SWReset
                            ' Each reset runs whenever its command is written. The payload word is
                            ' ignored.
                            _status = SusiCoreSoftReset()
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI Soft-Reset" + GetStatusString(_status), 0S, MyArray)
                            End If

                        Case SUSICommand.HWReset
                            _status = SusiCoreHardReset()
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SUSI Hard-Reset" + GetStatusString(_status), 0S, MyArray)
                            End If

                        ' The four read-only commands only log in debug mode, and their write job
                        ' still completes normally.
                        Case SUSICommand.LEDCount
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "LED Count Is Read-Only!", 0S, MyArray)
                            End If
                        Case SUSICommand.BrightnessMin
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Minimum Brightness Is Read-Only!", 0S, MyArray)
                            End If
                        Case SUSICommand.BrightnessMax
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Maximum Brightness Is Read-Only!", 0S, MyArray)
                            End If
                        Case SUSICommand.BrightnessStepping
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Brightness Stepping Is Read-Only!", 0S, MyArray)
                            End If

                        Case Else
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknown SUSI Command!", 0S, MyArray)
                            End If
                    End Select
                Case Else


            End Select

            ' Echoed for every job type, including types that copied nothing in DRANETRA_Auftrag.
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl

            ' Sent only when the job reached this point without an exception. A call skipped
            ' because IsRunning was set produces no callback at all.
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

            ' DRANETRA_Auftrag also clears this flag after GoForGold returns.
            BinNochDran = False
            IsRunning = False 'in jedem Fall wieder False setzen

        End If

    Catch ex As Exception
        Dim sTmp As String = ex.ToString
        sTmp = sTmp
        ' Clearing IsRunning here stops one failed job from blocking all later ones. BinNochDran
        ' is cleared by DRANETRA_Auftrag, which returns normally because this catch handles the
        ' exception.
        IsRunning = False
        ' Sent even when debug is off. The code argument is the Short sum 2530 + 7550 = 10080. If
        ' the callback is not set, this call throws out of the catch, and the catch in
        ' DRANETRA_Auftrag handles it.
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " + gAuftrag.GR.ToString + "/" + gAuftrag.PV.ToString + " Error reading:" + ex.ToString, 2530S + 7550S, MyArray)
    End Try

End Sub

End Class
