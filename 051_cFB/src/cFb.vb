' Plays back the records of a database connection one step at a time, driven by bits and values in
' the VDF process image, and describes its own pin layout through the IFB metadata properties. The
' host passes pin descriptors to FB_Init, which stores them in m_IN and m_Out. Each FB_Execute
' call then reads those pins, drives the CALROZO object with the DBConnection string, and writes
' status back to the output pins. Playback runs as a state machine in PlayStopZustand, timed with
' GetNow and TimeDelay, while Playmodus remembers which of the two play bits was seen last. VDF
' and CALROZO must be assigned before FB_Execute runs, and the pin arrays are used 1-based, so
' m_IN(n) and m_Out(n) belong to description index n-1.
Option Explicit On
Imports System.Math
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Host-supplied service objects, set only through the matching public properties near the end
    ''' of the class; FB_Execute dereferences VDF and CALROZO on every enabled cycle.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Members 0 to 14 are numbered in order, then the numbering jumps: FB_Bildwechsel is 30,
    ''' FB_Startabgeschlossen is 31 and FB_LAST is 36. Only FB_Zyklisch (1) is used, as the value
    ''' returned by FB_ConditionMust.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition 'kein Parameter
        FB_Zyklisch
        FB_VDF_BEDINGUNG 'VDF Lesen/Schreiben erlaubt, nicht bei Aushebung
        FB_Sekuendlich 'sekündlicher Aufruf, auch bei Aushebung, läuft im Thread/Task
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel

        FB_Bildwechsel = 30 'VDF Lesen/Schreiben erlaubt, nicht bei Aushebung
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung

        FB_LAST 'FB_Bildwechsel bis FB_LAST gelten für alle FB, nicht nur für Container Control FB

    End Enum
    Private Enum CategorieType
        none
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        controlling
        handling_input_ass
    End Enum
    ''' <summary>
    ''' Pin descriptors filled by FB_Init, 256 slots each, but FB_Execute reads only input slots 1
    ''' to 14 and output slots 1 to 5, matching m_IN_Parameter_Length and m_Out_Parameter_Length
    ''' below.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB DB player"
    Private m_IN_Parameter_Length As Integer = 14
    Private m_Out_Parameter_Length As Integer = 5
    ''' <summary>
    ''' Set to 1 in FB_Init when the current culture reads "3.14" with a point as decimal separator,
    ''' else 0; DezFormat uses it to pick the separator.
    ''' </summary>
    Private DezTrenZ As Short = 0
    Private PFlanke As Boolean
    Private PFlaBit As Boolean
    Private MFlanke As Boolean
    Private MFlaBit As Boolean
    Private IFlanke As Boolean
    Private AusgabeWert As Single
    Private SpeicherWert As Single

    Private AusgStatus As Boolean
    Private IntervMinus As Boolean

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Connection string passed to every CALROZO call. A constant pin sets it only while it is
    ''' still empty, while a linked string pin replaces it whenever the text changes.
    ''' </summary>
    Private DBConnection As String = ""
    ''' <summary>
    ''' DBActive and Initflag become True only after a DB_Load call returns without an exception,
    ''' and nothing in this class sets them back to False.
    ''' </summary>
    Private DBActive As Boolean
    Private Initflag As Boolean
    ''' <summary>
    ''' Playback state: 0 waits for a play bit, 1 loads once and clears output 2, 2 steps on the
    ''' timer, 3 holds until the play bit of the current mode comes back.
    ''' </summary>
    Private PlayStopZustand As Integer

    ''' <summary>
    ''' 0 before any play bit was seen, 2 after the bit read into PlayFW, 1 after the bit read into
    ''' PlayRW; states 2 and 3 watch the bit that belongs to this mode.
    ''' </summary>
    Private Playmodus As Integer = 0

    ''' <summary>
    ''' Last record pointer setpoint that the database was found to hold; input 11 is acted on only
    ''' while its value differs from this.
    ''' </summary>
    Private Soll_RecordIndex_Backup As Integer
    Private PSQL As String
    ''' <summary>
    ''' Last select text passed to DB_SetSelectString, so the same text does not cause a new select
    ''' and reload on every cycle.
    ''' </summary>
    Private tSQLBackup As String


    ''' <summary>
    ''' Earliest time for the next timed playback step, always computed with GetNow.
    ''' </summary>
    Private StartTime As DateTime


    ''' <summary>
    ''' Milliseconds between timed steps and the number of records per step command; a zero from a
    ''' pin is replaced by 1000 and 10.
    ''' </summary>
    Private TimeDelay As Integer
    Private StepSize As Integer
    ''' <summary>
    ''' Indexed by CategorieType values, so IN_Parameter_Description(-1) returns the entry at
    ''' data_management, position 2.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor by position into the 256-slot arrays; more than 256 entries would
    ''' throw. Bedingung is not stored. The check below compares the string "3.14" with a Double,
    ''' which converts the string using the current culture, so the result is True only where a
    ''' point is the decimal separator.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, Bedingung As Integer) Implements IFB.FB_Init
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        Dim tf As Double = 3.14
        If ("3.14" = tf) = True Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' One cycle of the block. The order is fixed: pins are read and one-shot bits cleared, state 0
    ''' may move the pointer before RecordCount and CurrentRecordIndex are sampled, then loading,
    ''' timed steps and manual moves run, and the outputs are written last.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Dim Rewind As Boolean
        Dim Forward As Boolean
        Dim Close As Boolean
        Dim Aktivieren As Boolean
        Dim PlayFW As Boolean
        Dim PlayRW As Boolean
        Dim rwSteps As Boolean
        Dim fwSteps As Boolean
        Try

            If FB_Paused = -1 Then GoTo fertig

            Dim RecordCount As Integer

            Dim CurrentRecordIndex As Integer
            Dim ImportANDSave As Boolean = False

            Dim NewCurrentRecordIndex As Integer

            Dim KeineZeile As Boolean

            Dim MLWert As Integer
            Dim MLLWert As Integer

            ' Bedingungseingang
            KeineZeile = False
            Dim Index As Integer
            Index = 1
            '***********************************************************************
            'Freigabe
            Dim bEnable As Integer
            ' A constant "0" disables and any other constant enables; with neither a constant nor
            ' a linked bit, bEnable keeps its default 0 and the block stays disabled.
            If Len(m_IN(Index).Konstante) > 0 Then
                If m_IN(Index).Konstante = "0" Then
                    bEnable = 0
                Else
                    bEnable = 1
                End If
            ElseIf m_IN(Index).Anzahl > 0 Then
                bEnable = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)
            End If
            ' While disabled only output 1 is forced to 0; no database call is made and no other
            ' state changes.
            If bEnable = 0 Then
                ' Bedingung Ausgang, wenn nicht verbunden dann überspringen
                Index = 1
                ' The bit is written only when the stored value differs, which avoids a write on
                ' every cycle; the same read-compare-write pattern is used for every output below.
                If m_Out(Index).Anzahl > 0 Then
                    Dim b1 As Integer = 0
                    Dim b2 As Integer = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                    If b1 <> b2 Then
                        VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, b1)
                    End If


                End If

                GoTo fertig
            End If

            'DB Open
            Index = 2
            If Len(m_IN(Index).Konstante) > 0 Then
                If DBConnection.Length = 0 Then DBConnection = m_IN(Index).Konstante
            ElseIf m_IN(Index).Anzahl > 0 Then
                Dim OrgString As String = ""
                ' Anzahl is the pin width in bits, so dividing by 8 gives the character count,
                ' e.g. 256 bits read 32 characters; a changed text replaces the connection and
                ' requests a reload further down.
                OrgString = VDF.ReadASCII(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Anzahl / 8).Trim
                If OrgString <> DBConnection Then
                    DBConnection = OrgString
                    ImportANDSave = True
                End If
            End If
            'Zeit 
            Index = 12
            If Len(m_IN(Index).Konstante) > 0 Then

                ' The constant text is converted to Integer implicitly, so non-numeric text throws
                ' and ends the cycle through the Catch.
                TimeDelay = m_IN(Index).Konstante
                If TimeDelay = 0 Then TimeDelay = 1000
            ElseIf m_IN(Index).Anzahl > 0 Then
                ' Only 16- and 32-bit pins are read; other widths keep the previous value, and a 0
                ' falls back to 1000 ms.
                If m_IN(Index).Anzahl = 16 Then TimeDelay = VDF.ReadInt(m_IN(Index).GR, m_IN(Index).PV)
                If m_IN(Index).Anzahl = 32 Then TimeDelay = VDF.ReadDint(m_IN(Index).GR, m_IN(Index).PV)
                If TimeDelay = 0 Then TimeDelay = 1000

            End If
            'stepsize
            Index = 13
            If Len(m_IN(Index).Konstante) > 0 Then

                StepSize = m_IN(Index).Konstante
                If StepSize = 0 Then StepSize = 10
            ElseIf m_IN(Index).Anzahl > 0 Then
                ' Same rules as the time pin: only 16- or 32-bit widths are read, and 0 falls back
                ' to 10 steps.
                If m_IN(Index).Anzahl = 16 Then StepSize = VDF.ReadInt(m_IN(Index).GR, m_IN(Index).PV)
                If m_IN(Index).Anzahl = 32 Then StepSize = VDF.ReadDint(m_IN(Index).GR, m_IN(Index).PV)
                If StepSize = 0 Then StepSize = 10


            End If

            'abspielen

            Index = 4
            ' Seeing this bit while in mode 0 or 1 switches to mode 2 and clears the bit at
            ' m_IN(3), so only one play direction stays latched; in mode 2 nothing is written.
            If m_IN(Index).Anzahl > 0 Then
                PlayFW = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)
                If PlayFW = True Then
                    If Playmodus = 0 Or Playmodus = 1 Then
                        Playmodus = 2
                        Index = 3
                        ' Input Play Stop Taster löschen
                        If m_IN(Index).Anzahl > 0 Then
                            VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                        End If
                    End If

                End If

            End If

            ' Mirror of the block above for the other direction: mode 1 is chosen and the bit at
            ' m_IN(4) is cleared.
            Index = 3
            If m_IN(Index).Anzahl > 0 Then
                PlayRW = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)
                If PlayRW = True Then
                    If Playmodus = 0 Or Playmodus = 2 Then
                        Playmodus = 1
                        Index = 4
                        ' Input Play Stop Taster löschen
                        If m_IN(Index).Anzahl > 0 Then
                            VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                        End If
                    End If

                End If

            End If
            ' Lokale Maschine
            Select Case PlayStopZustand

                Case 0
                    ' A PlayFW start at index 0 jumps to the last record (count-1, e.g. 9 of 10
                    ' records) and a PlayRW start at the last record jumps to 0. This must happen
                    ' before CurrentRecordIndex is sampled below, or the end checks would stop
                    ' playback in the same cycle.
                    If (PlayFW = True AndAlso 0 = CALROZO.DB_GetCurrentRecordIndex(DBConnection)) Then
                        CALROZO.DB_SetCurrentRecordIndex(DBConnection, CALROZO.DB_GetRecordCount(DBConnection) - 1)

                    End If
                    If (PlayRW = True AndAlso CALROZO.DB_GetCurrentRecordIndex(DBConnection) = CALROZO.DB_GetRecordCount(DBConnection) - 1) Then
                        CALROZO.DB_SetCurrentRecordIndex(DBConnection, 0)


                    End If
                    ' The first timed step waits TimeDelay from now; state 1 then loads the data
                    ' before stepping begins.
                    If PlayFW Or PlayRW Then
                        StartTime = GetNow()
                        If TimeDelay = 0 Then TimeDelay = 1000
                        StartTime = StartTime.AddMilliseconds(TimeDelay)
                        PlayStopZustand = 1
                    End If

                ' A released play bit for the current mode moves to state 3, and setting it again
                ' returns to state 2 without a reload or a new start time.
                Case 2
                    Select Case Playmodus
                        Case 1
                            If PlayRW = False Then
                                PlayStopZustand = 3

                            End If
                        Case 2
                            If PlayFW = False Then
                                PlayStopZustand = 3


                            End If
                    End Select

                Case 3
                    Select Case Playmodus
                        Case 1
                            If PlayRW = True Then
                                PlayStopZustand = 2


                            End If
                        Case 2
                            If PlayFW = True Then
                                PlayStopZustand = 2


                            End If
                    End Select

            End Select

            'Eingang rewind/first
            Index = 5
            ' Each navigation bit acts as a one-shot command: it is latched into a local and
            ' cleared in VDF in the same cycle, and the matching CALROZO call runs further down.
            If m_IN(Index).Anzahl > 0 Then
                Rewind = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)
                If Rewind Then
                    ' Input Rewind Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)


                End If
            End If
            'Eingang Last 
            Index = 6
            If m_IN(Index).Anzahl > 0 Then
                Close = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)

                If Close Then
                    ' Input fw Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
            End If
            'Eingang Prev
            Index = 7

            If m_IN(Index).Anzahl > 0 Then
                Aktivieren = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)

                If Aktivieren Then
                    ' Input fw Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
            End If
            'Eingang Next
            Index = 8
            If m_IN(Index).Anzahl > 0 Then
                Forward = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)

                If Forward Then
                    ' Input fw Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
            End If
            'eingang rw
            Index = 9
            If m_IN(Index).Anzahl > 0 Then
                rwSteps = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)

                If rwSteps Then
                    ' Input rw Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
            End If

            'eingang fw
            Index = 10
            If m_IN(Index).Anzahl > 0 Then
                fwSteps = VDF.ReadBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1)

                If fwSteps Then
                    ' Input fw Taster löschen
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
            End If


            ' Sampled once, after any jump in state 0 and before this cycle's timed and manual
            ' steps, so the end checks below see the position from before those steps.
            RecordCount = CALROZO.DB_GetRecordCount(DBConnection)
            CurrentRecordIndex = CALROZO.DB_GetCurrentRecordIndex(DBConnection)


            ' Eingang Soll_Recordindex
            Index = 11
            ' A changed setpoint is applied only when DB_IsActive returns 0. With a setpoint of 7
            ' and a backup of 3, one cycle sets index 7, the next finds 7 and stores it as the
            ' backup, and the third sees no change; KeineZeile stays True through the first two,
            ' which keeps output 5 unwritten.
            If m_IN(Index).Anzahl > 0 Then
                If m_IN(Index).Anzahl = 16 Then NewCurrentRecordIndex = VDF.ReadInt(m_IN(Index).GR, m_IN(Index).PV)
                If m_IN(Index).Anzahl = 32 Then NewCurrentRecordIndex = VDF.ReadDint(m_IN(Index).GR, m_IN(Index).PV)
                If NewCurrentRecordIndex <> Soll_RecordIndex_Backup Then
                    'vokrecordindex beschreibbar
                    If CALROZO.DB_IsActive(DBConnection) = 0 Then
                        KeineZeile = True
                        'recordpointer anpassen
                        If CALROZO.DB_GetCurrentRecordIndex(DBConnection) <> NewCurrentRecordIndex Then
                            CALROZO.DB_SetCurrentRecordIndex(DBConnection, NewCurrentRecordIndex)
                        Else
                            Soll_RecordIndex_Backup = NewCurrentRecordIndex
                        End If
                    End If
                Else
                    KeineZeile = False


                End If


            End If
            ' SQL Select einlesen oder Konstante verwenden
            Index = 14
            ' PSQL is cleared on every cycle. An empty result keeps the previous select, and a
            ' changed non-empty text is sent to DB_SetSelectString and requests a reload.
            PSQL = ""
            If Len(m_IN(Index).Konstante) > 0 Then
                PSQL = m_IN(Index).Konstante
            ElseIf m_IN(Index).Anzahl > 0 Then
                PSQL = VDF.ReadASCII(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Anzahl / 8).Trim
            End If

            If PSQL IsNot Nothing Then
                If PSQL.Length > 0 Then
                    If tSQLBackup <> PSQL Then
                        tSQLBackup = PSQL
                        CALROZO.DB_SetSelectString(DBConnection, PSQL)
                        ImportANDSave = True
                    End If
                End If
            End If

            ' Initflag limits this load to one successful call per instance. Exceptions are
            ' swallowed and the state moves to 2 either way, clearing output 2 on the way.
            If PlayStopZustand = 1 Then ' init
                Try
                    If Not Initflag Then
                        CALROZO.DB_Load(DBConnection)
                        Initflag = True
                        DBActive = True

                    End If
                    Index = 2
                    If m_Out(Index).Anzahl > 0 Then
                        MLWert = 0
                        MLLWert = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                        If MLWert <> MLLWert Then
                            VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, MLWert)
                        End If
                    End If
                Catch ex As Exception
                End Try
                PlayStopZustand = 2

            End If
            If PlayStopZustand = 2 Then
                ' At most one timed step per TimeDelay, rescheduled from the current time rather
                ' than from StartTime, so late cycles cause no catch-up steps. With 500 ms and a
                ' 200 ms call rate, steps land about every 600 ms. PlayRW steps with DB_Next and
                ' PlayFW with DB_Previous.
                If GetNow() > StartTime Then
                    StartTime = GetNow().AddMilliseconds(TimeDelay)
                    If PlayRW = True Then
                        CALROZO.DB_Next(DBConnection)

                    End If
                    If PlayFW = True Then
                        CALROZO.DB_Previous(DBConnection)

                    End If


                End If
            End If

            ' End of DB_Next playback: with records present and a sampled index above 0 and at or
            ' past count-1 (9 of 10), the state returns to 0, the bit at m_IN(3) is cleared and
            ' output 2 becomes 1. Index 0 is excluded, so a single-record set never ends here.
            If PlayRW = True AndAlso CurrentRecordIndex > 0 And RecordCount > 0 And CurrentRecordIndex >= (RecordCount - 1) Then  'Ende erreicht
                PlayStopZustand = 0
                Index = 3

                If m_IN(Index).Anzahl > 0 Then
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)


                End If
                Index = 2
                If m_Out(Index).Anzahl > 0 Then
                    MLWert = 1
                    MLLWert = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                    If MLWert <> MLLWert Then
                        VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, MLWert)

                    End If
                End If

            End If
            ' End of DB_Previous playback: index 0 with at least one record returns to state 0,
            ' clears the bit at m_IN(4) and sets output 2 to 1.
            If PlayFW = True And CurrentRecordIndex = 0 And RecordCount > 0 Then  'Ende erreicht
                PlayStopZustand = 0
                Index = 4

                If m_IN(Index).Anzahl > 0 Then
                    VDF.WriteBitB(m_IN(Index).GR, m_IN(Index).PV, m_IN(Index).Offset, 1, 0)

                End If
                Index = 2
                If m_Out(Index).Anzahl > 0 Then
                    MLWert = 1
                    MLLWert = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                    If MLWert <> MLLWert Then
                        VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, MLWert)

                    End If
                End If
            End If

            ' Loads when no load has succeeded yet, or when the connection or select text changed
            ' this cycle. The two flags are set only if DB_Load returns, so a failing load is
            ' tried again on the next cycle.
            If DBActive = False Or ImportANDSave = True Then
                Try


                    'DB Öffnen und Selektieren
                    CALROZO.DB_Load(DBConnection)

                    Initflag = True
                    DBActive = True

                Catch ex As Exception
                End Try
            End If

            Dim bBusy As Boolean = False


            ' Taken before the navigation calls, so output 3 shows the busy state from before this
            ' cycle's moves.
            bBusy = CALROZO.DB_IsActive(DBConnection)

            ' If several command bits were set in one cycle, all their calls run, in this fixed
            ' order.
            If Rewind Then CALROZO.DB_First(DBConnection)
            If Close Then CALROZO.DB_Last(DBConnection)
            If Forward Then CALROZO.DB_Next(DBConnection)
            If Aktivieren Then CALROZO.DB_Previous(DBConnection)
            Dim i As Integer
            ' Each step command calls DB_Next or DB_Previous StepSize times, e.g. 10 calls for the
            ' default; a negative StepSize makes no calls.
            If fwSteps Then
                If StepSize = 0 Then StepSize = 10
                For i = 1 To StepSize
                    CALROZO.DB_Next(DBConnection)

                Next
            End If
            If rwSteps Then
                If StepSize = 0 Then StepSize = 10
                For i = 1 To StepSize
                    CALROZO.DB_Previous(DBConnection)

                Next
            End If
            NewCurrentRecordIndex = CALROZO.DB_GetCurrentRecordIndex(DBConnection)


            ' Ausgang wenn True Satz = importiert

            Index = 1

            ' Output 1 is 1 once any load has succeeded; it is forced to 0 only during disabled
            ' cycles and returns to 1 on the next enabled one.
            If m_Out(Index).Anzahl > 0 Then
                Dim mvorgang As Integer = 0
                If Initflag = True Then mvorgang = 1
                Dim DB_Out_1_OL As Integer = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                If mvorgang <> DB_Out_1_OL Then VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, mvorgang)

            End If

            ' 'Ausgang wenn True  bedeutete, keine Steps mehr im Puffer
            Index = 3

            If m_Out(Index).Anzahl > 0 Then
                Dim mvorgang As Integer = 0
                If bBusy = True Then mvorgang = 1
                Dim DB_Out_2_OL As Integer = VDF.ReadBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1)
                If mvorgang <> DB_Out_2_OL Then VDF.WriteBitB(m_Out(Index).GR, m_Out(Index).PV, m_Out(Index).Offset, 1, mvorgang)

            End If
            'Ausgang RecordCount
            Index = 4

            ' The record count is read again after the moves and written with the pin width;
            ' widths other than 16 or 32 bits write nothing.
            If m_Out(Index).Anzahl > 0 Then
                RecordCount = CALROZO.DB_GetRecordCount(DBConnection)
                Dim ML_Out_4_OL As Integer
                If m_Out(Index).Anzahl = 16 Then ML_Out_4_OL = VDF.ReadInt(m_Out(Index).GR, m_Out(Index).PV)
                If m_Out(Index).Anzahl = 32 Then ML_Out_4_OL = VDF.ReadDint(m_Out(Index).GR, m_Out(Index).PV)
                If RecordCount <> ML_Out_4_OL Then
                    If m_Out(Index).Anzahl = 16 Then VDF.WriteInt(m_Out(Index).GR, m_Out(Index).PV, RecordCount)
                    If m_Out(Index).Anzahl = 32 Then VDF.WriteDint(m_Out(Index).GR, m_Out(Index).PV, RecordCount)
                End If
            End If
            'Ausgang CurrentRecordIndex
            Index = 5

            ' Bedingung für Recordindex schreiben*************************
            If m_Out(Index).Anzahl > 0 AndAlso KeineZeile = False AndAlso CALROZO.DB_IsActive(DBConnection) = 0 Then
                ' Reached only when no setpoint from input 11 is being applied and DB_IsActive
                ' returns 0, so the pointer is not reported while the database is busy or being
                ' repositioned.
                Dim DB_Out_5_OL As Integer
                DB_Out_5_OL = CALROZO.DB_GetCurrentRecordIndex(DBConnection)
                Dim ML_Out_5_OL As Integer
                If m_Out(Index).Anzahl = 16 Then ML_Out_5_OL = VDF.ReadInt(m_Out(Index).GR, m_Out(Index).PV)
                If m_Out(Index).Anzahl = 32 Then ML_Out_5_OL = VDF.ReadDint(m_Out(Index).GR, m_Out(Index).PV)
                If DB_Out_5_OL <> ML_Out_5_OL Then
                    If m_Out(Index).Anzahl = 16 Then VDF.WriteInt(m_Out(Index).GR, m_Out(Index).PV, DB_Out_5_OL)
                    If m_Out(Index).Anzahl = 32 Then VDF.WriteDint(m_Out(Index).GR, m_Out(Index).PV, DB_Out_5_OL)

                End If


            End If

            If bBusy Then GoTo fertig


        Catch ex As Exception
            ' The exception text is kept for FB_ErrorText instead of reaching the caller, and the
            ' rest of the cycle is skipped.
            p_ErrorString = ex.ToString
        End Try
fertig:
    End Function
    ''' <summary>
    ''' Runs once per instance, guarded by the Static flag, and does its work only on Windows CE. It
    ''' spins until Now.Second changes, then records the tick remainder at that moment, so
    ''' Milliseconds counts from the clock's last whole-second change. The first call can block for
    ''' up to one second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static CycleStartTick As Boolean
        If CycleStartTick = True Then Return
        CycleStartTick = True

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim startsecond As Integer = 0
            Dim nextSecond As Integer = 0
            startsecond = Now.Second
            nextSecond = startsecond
            While (nextSecond = startsecond)
                nextSecond = Now.Second
            End While
            MilliSeconds_offset = Environment.TickCount Mod 1000
            ' TickCount is a signed 32-bit millisecond count and goes negative after about 24.9
            ' days of uptime. Adding 1000 keeps the remainder in the range 0 to 999.
            If ((MilliSeconds_offset < 0)) Then MilliSeconds_offset = (MilliSeconds_offset + 1000)
        End If
    End Sub
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Takes the signed tick count modulo 1000 and moves negative remainders into 0 to 999 before
    ''' the offset is applied.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim my_msec As Integer

        my_msec = Environment.TickCount Mod 1000
        If ((my_msec < 0)) Then my_msec = (my_msec + 1000)
        ' The offset is subtracted with wrap-around. For an offset of 300, a tick remainder of 750
        ' gives 450 and a remainder of 100 gives 800. Equal values give 0.
        If (my_msec >= MilliSeconds_offset) Then
            Milliseconds = (my_msec - MilliSeconds_offset)
        Else
            Milliseconds = (1000 + my_msec - MilliSeconds_offset)
        End If

        ' The wrap-around above already keeps the value in 0 to 999; these lines clamp it once
        ' more.
        If (Milliseconds < 0) Then Milliseconds = 0
        If (Milliseconds > 999) Then Milliseconds = 999
    End Function
    ''' <summary>
    ''' On Windows CE the tick-based millisecond part is added to DateTime.Now; elsewhere
    ''' DateTime.Now is returned unchanged. All playback timing in FB_Execute uses this function.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            GetNow = DateTime.Now
            GetNow = GetNow.AddMilliseconds(Milliseconds)
        Else
            GetNow = DateTime.Now
        End If

    End Function
    ''' <summary>
    ''' Rewrites every point and comma to the separator chosen by DezTrenZ, e.g. "1,5" becomes "1.5"
    ''' when DezTrenZ is 1; text with neither character comes back unchanged.
    ''' </summary>
    Public Function DezFormat(strEingang As String) As String

        Dim strErgebnis As String
        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then ' Windows Einstellung '.'
                strErgebnis = strEingang.Replace(",", ".")

            Else 'Windows Einstellung ','
                strErgebnis = strEingang.Replace(".", ",")

            End If
        Else
            strErgebnis = strEingang
        End If
        Return strErgebnis
    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute


    End Function

    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "J.Doe"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.com"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2016.07.01"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and stores it in an Integer, which rounds:
    ''' "AB" gives 65 + 66 = 131, root about 11.45, result "11". Strings with the same code sum give
    ''' the same result, and an empty string returns an empty result.
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next

        crc = Sqrt(crc)
        Return crc.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Indices match IN_Parameter_Description, and FB_Execute reads the pin for index n from
    ''' m_IN(n+1); any unknown index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get

            Select Case Index

                Case 0 'Aktivieren
                    Return "BIT"
                Case 1
                    Return "STRING"
                Case 2
                    Return "BIT"
                Case 3
                    Return "BIT"
                Case 4
                    Return "BIT"
                Case 5
                    Return "BIT"
                Case 6
                    Return "BIT"
                Case 7
                    Return "BIT"
                Case 8
                    Return "BIT"
                Case 9
                    Return "BIT"
                Case 10
                    Return "DINT"

                Case 11
                    Return "INT"
                Case 12
                    Return "INT"
                Case 13
                    Return "STRING"
                Case Else
                    Return "BIT"
            End Select


        End Get

    End Property

    ''' <summary>
    ''' Index 0 reports 2 and indices 1 to 3 report 1; every other pin, including the step commands
    ''' and the SQL text, reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get '0ptional 0=nicht optional 1=optional 2=Konstante

            Select Case Index

                Case 0
                    Return 2
                Case 1
                    Return 1
                Case 2
                    Return 1
                Case 3
                    Return 1
                Case Else
                    Return 0


            End Select
        End Get

    End Property

    ''' <summary>
    ''' Index -1 returns the category name instead of a pin description, and unknown indices return
    ''' an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "Active"
                Case 1
                    Return "DataBase connection"
                Case 2
                    Return "Play forward"
                Case 3
                    Return "Play reverse"
                Case 4
                    Return "First record"
                Case 5
                    Return "Last record"
                Case 6
                    Return "Previous record"
                Case 7
                    Return "Next record"
                Case 8
                    Return "Rewind X steps"
                Case 9
                    Return "Forward X steps"
                Case 10
                    Return "Record pointer"
                Case 11
                    Return "Time delay(msec)"
                Case 12
                    Return "Step size"
                Case 13
                    Return "SQL select"

                Case Else
                    Return ""

            End Select
        End Get

    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get

            Return m_IN_Parameter_Length

        End Get

    End Property

    ''' <summary>
    ''' Indices 3 and 4 are declared DINT, yet FB_Execute also handles 16-bit links for them and
    ''' picks ReadInt or WriteInt by Anzahl.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"

                Case 1
                    Return "BIT"


                Case 2
                    Return "BIT"

                Case 3
                    Return "DINT"

                Case 4
                    Return "DINT"

                Case Else
                    Return "BIT"

            End Select
        End Get

    End Property

    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get

            Select Case Index
                Case 0
                    Return "DB active"

                Case 1
                    Return "Done"

                Case 2
                    Return "Busy state"

                Case 3
                    Return "Record count"

                Case 4
                    Return "Record pointer"

                Case Else
                    Return ""

            End Select


        End Get
    End Property

    ''' <summary>
    ''' Every output index reports 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get  '0ptional 0=nicht optional 1=optional 2=Konstante
            Select Case Index
                Case Else
                    Return 0

            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length

        End Get

    End Property

    Public Property FB_Condition As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 1, the FB_Zyklisch member of Conditions.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
        End Get

    End Property

    Public Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property


    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Return "DB record player"
        End Get
    End Property

    Public Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR As Integer Implements IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get

    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False

        End Get
    End Property

    Dim m_MainForm As Object


    ''' <summary>
    ''' The Form argument is ignored; the same stored object is returned and replaced for any
    ''' argument.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reads and writes all pins through this object, so it must be set before the first
    ''' enabled cycle.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Every database call in FB_Execute goes through this object, always with DBConnection as the
    ''' first argument.
    ''' </summary>
    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
