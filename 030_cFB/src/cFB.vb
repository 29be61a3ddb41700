' Tracks the minimum, maximum and average of one DINT input for a host that drives the block
' through the IFB interface. The host sets VDF and then calls FB_Init with the input and output
' descriptors. FB_Init copies them into m_IN and m_Out and seeds m_min, m_max, altWert, Summe,
' Anzahl and StartTime. Each later FB_Execute reads the input through VDF, updates those fields,
' and writes the min, max and average values and their flag bits back through VDF. The average
' samples either on every change of the value or, when a trigger time in milliseconds is given,
' once per interval timed by GetNow. The other members report fixed metadata such as parameter
' types, descriptions and counts.
Imports FB_Interfaces.Lannetec

Imports System.Runtime.InteropServices

Public Class cFB
    Implements IFB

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
    ''' Fixed 256-entry descriptor copies; FB_Init throws IndexOutOfRangeException if the host
    ''' passes more entries. Only indices 1 to 3 of m_IN and 1 to 6 of m_Out are used.
    ''' </summary>
    Private m_IN() As IFB.PV_Struct = New IFB.PV_Struct(255) {}
    Private m_Out() As IFB.PV_Struct = New IFB.PV_Struct(255) {}
    Private m_Name As String = "CALLARO FB MinMaxAv DINT"

    Private m_IN_Parameter_Length As Integer = 3
    Private m_Out_Parameter_Length As Integer = 6

    Private m_min As Integer
    Private m_max As Integer

    ''' <summary>
    ''' Long so the running sum of Integer samples can grow past the Integer range, for example two
    ''' samples of 2,000,000,000 each.
    ''' </summary>
    Private Summe As Long
    Private Anzahl As Integer
    ''' <summary>
    ''' Last value fed into the average. In change mode a sample is taken only when the input
    ''' differs from it, so it is seeded to a value that differs from the starting input.
    ''' </summary>
    Private altWert As Integer
    Private m_mittelwert As Integer
    Private StartTime As Date


    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Public Property [FB_ErrorText]() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    Private Enum CategorieType
        none
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        control
        handling_input_ass
    End Enum

    Private Enum Conditions
        FB_No_condition
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich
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
        ''' <summary>
        ''' Members after this one continue from 30, so FB_Startabgeschlossen is 31 and FB_LAST is
        ''' 36, while the members before it run from 0 to 14.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    ''' <summary>
    ''' Kept in the same order as CategorieType, so an enum value used as an index yields its own
    ''' name, as in IN_Parameter_Description for index -1.
    ''' </summary>
    Dim Categories As String() =
        {
         CategorieType.none.ToString, _
         CategorieType.logic.ToString, _
         CategorieType.data_management.ToString, _
         CategorieType.math_functions.ToString, _
         CategorieType.converter.ToString, _
         CategorieType.impulse_signal_gen.ToString, _
         CategorieType.management_ratios.ToString, _
         CategorieType.timer.ToString, _
         CategorieType.control.ToString, _
         CategorieType.handling_input_ass.ToString}

    Public Property [FB_Paused]() As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Public ReadOnly Property [FB_Threaded]() As Integer Implements IFB.FB_Threaded
        Get
            ' Always 0, so the block reports itself as not threaded.
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Initialisierung
    ''' </summary>
    ''' <param name="IN_P"></param>
    ''' <param name="Out_P"></param>
    ''' <param name="Bedingung"></param>
    ''' <remarks></remarks>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        Dim Wert1 As Integer
        Dim WertN As Integer
        Dim aktWert As Integer
        Dim j As Integer

        'immer Eingang übernehmen / vorbereiten
        For i = 0 To IN_P.Length - 1
            ' The descriptors are copied as-is. Later calls use GR, PV, Offset, Anzahl and
            ' Konstante from these copies, not from the caller's arrays.
            m_IN(i) = IN_P(i)
        Next i

        'immer Ausgang übernehmen / vorbereiten
        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next j

        'wenn Eingang angebunden, dann jetzt aktuellen Wert einlesen und prüfen,
        'ob wir bei Null neu anfangen:
        If (m_IN(1).Anzahl > 31) Then
            ' aktWert stays 0 unless the value input's Anzahl exceeds 31, so an unbound input
            ' seeds min, max and altWert from 0.
            aktWert = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)

        End If

        'prüfen, ob mittelwert angebunden ist:
        If (m_Out(5).Anzahl > 31) Then
            'es wurde ein mittelwert angebunden.. wir initialisieren deshalb
            'zuerst den altWert:
            If (aktWert = 0) Then
                ' Makes the first FB_Execute in change mode always sample. For example, aktWert 0
                ' gives altWert -1, and a first reading of 0 differs from -1. Any nonzero aktWert
                ' gives altWert 0.
                altWert = -1
            Else
                altWert = 0
            End If
            'als nächstes
            Summe = 0
            Anzahl = 0
        End If

        ' Both stored outputs are read only when both are bound. Otherwise Wert1 and WertN stay 0
        ' and the Else branch below is taken.
        If (m_Out(1).Anzahl > 31 And m_Out(3).Anzahl > 31) Then
            Wert1 = VDF.ReadDint(m_Out(1).GR, m_Out(1).PV)
            WertN = VDF.ReadDint(m_Out(3).GR, m_Out(3).PV)
        End If


        ' Keeps the stored extremes only when they form a real range. For example, a stored min of
        ' 5 and max of 20 are kept, while 0 and 0, or a min above the max, re-seed both from
        ' aktWert and write it out.
        If WertN > Wert1 Then
            m_min = Wert1
            m_max = WertN
        Else
            '2008-05-28:
            'ursprünglich war das ELSE weggefallen... 
            m_min = aktWert
            m_max = aktWert
            If m_Out(1).Anzahl > 31 Then
                VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_min, 0)
            End If

            If m_Out(3).Anzahl > 31 Then
                VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, m_max, 0)
            End If
        End If

        'wenn der Mittelwert mit Trigger auf eine Zeitdifferenz angebunden 
        'ist, dann den StartTime auf jetzt setzen:
        StartTime = Me.GetNow
    End Sub

    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, vbInformation)
    End Sub

    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, vbCritical)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function


    ''' <summary>
    ''' Class field, so when the value input is not bound (Anzahl 0) the previous reading is reused
    ''' on each call.
    ''' </summary>
    Dim Wert As Integer

    ''' <summary>
    ''' Ausführung des Funktionsblocks
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If Me.FB_Paused = -1 Then Exit Function

            'Eingang lesen:
            If m_IN(1).Anzahl > 0 Then
                ' The value input is read when Anzahl is above 0, while the outputs below are
                ' written only when their Anzahl exceeds 31.
                Wert = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)

            End If


            'prüfen, ob Triggerzeitpunkt für Durchschnitt erreicht ist:
            Dim trig As Integer = 0
            ' A constant wins over an address. A string like "500" converts implicitly to 500. A
            ' non-numeric string raises an exception that is swallowed, which leaves trig at 0
            ' (change-based averaging) without trying the address.
            If Not (m_IN(3).Konstante Is Nothing) AndAlso m_IN(3).Konstante.Length > 0 Then
                Try
                    'Konstante:
                    trig = m_IN(3).Konstante
                Catch ex As Exception
                    'Ausnahmebehandlung, falls keine Konstante
                    'sondern eine Adresse angegeben wurde
                End Try
            ElseIf m_IN(3).Anzahl > 0 Then
                'Adresse:
                trig = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
            End If


            'Eingang für Reset auslesen:
            If m_IN(2).Anzahl > 0 Then
                ' Only a read result of exactly 1 counts as a reset request.
                Dim bReset As Integer = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)
                If bReset = 1 Then

                    'die Ausgänge auf den Min und Max-Wert stellen. Also kein
                    'Reset des Ausgangs sondern so tun als sei der Eingangswert
                    'zum ersten Mal eingeschaltet worden. 
                    m_min = Wert
                    m_max = Wert
                    m_mittelwert = Wert   '2008-05-28
                    ' Same seeding rule as FB_Init, so in change mode the reset call itself
                    ' samples Wert at once, giving an average equal to Wert.
                    If Wert = 0 Then
                        altWert = -1   '2008-05-28: 0 bedeutet kein Ausgang, also -1
                    Else
                        altWert = 0
                    End If
                    Summe = 0
                    Anzahl = 0

                    'der Ausgang für Reset, sofern angeschlossen, muss selber
                    'true (scharf) sein (daher das Reset...):
                    VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)

                    ' und dann alle Ausgänge schreiben, falls bitAng > 0:
                    If m_Out(1).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                    End If

                    If m_Out(2).Anzahl > 0 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If

                    If m_Out(3).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                    End If

                    If m_Out(4).Anzahl > 0 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)
                    End If
                End If
            End If

            'prüfen, ob wir einen neuen min-Wert haben:
            If Wert < m_min Then
                m_min = Wert

                If m_Out(1).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                End If

                If m_Out(2).Anzahl > 0 Then
                    ' The flag is written with 1 on every new minimum and stays at 1 until a reset
                    ' writes 0.
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
            End If

            'prüfen, ob wir einen neuen max-Wert haben:
            If Wert > m_max Then
                m_max = Wert

                If m_Out(3).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                End If

                If m_Out(4).Anzahl > 0 Then
                    ' The max flag behaves like the min flag: 1 on each new maximum, 0 only on
                    ' reset.
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                End If
            End If


            'jetzt der mittelwert:
            If m_Out(5).Anzahl > 31 Then
                'prüfen, welcher wert gemittelt werden soll:
                Dim bWennAlterWertUnterschiedet As Boolean = False
                ' A positive trig switches from change-based to time-based sampling. A zero or
                ' negative trig falls back to comparing with altWert.
                If trig > 0 Then
                    'triggerzeitpunkt wurde angegeben
                    If GetNow > StartTime Then
                        'wir sind innerhalb des Triggerzeitpunktes
                        bWennAlterWertUnterschiedet = True
                        ' The next deadline is measured from now, not from the old StartTime. For
                        ' example, with trig 1000, a sample at 10:00:00.300 sets the next deadline
                        ' to 10:00:01.300, even if the call came late.
                        StartTime = Me.GetNow
                        StartTime = StartTime.AddMilliseconds(trig)
                    End If
                Else
                    ' In change mode a value that alternates, like 4, 7, 4, is sampled each time,
                    ' so repeats after a change count again.
                    If Wert <> altWert Then
                        bWennAlterWertUnterschiedet = True
                    End If
                End If

                If bWennAlterWertUnterschiedet = True Then
                    'ok wir ermitteln einen neuen durschnitt:
                    Summe = Summe + Wert
                    Anzahl += 1
                    altWert = Wert
                    bWennAlterWertUnterschiedet = False

                    'Provisorium 2006-02-17:
                    m_mittelwert = Summe / Anzahl

                    If m_Out(6).Anzahl > 0 Then
                        ' In trigger mode the average flag is written with 1 on every sample,
                        ' whether or not the average changed.
                        If trig > 0 Then
                            VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                        Else
                            'mittelwert wird als Dint geschrieben, daher hier
                            'ebenfalls Dint lesen, damit Change richtig funktioniert
                            If m_mittelwert <> VDF.ReadDint(m_Out(5).GR, m_Out(5).PV) Then
                                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                            End If
                        End If
                    End If

                    VDF.WriteDint(m_Out(5).GR, m_Out(5).PV, m_mittelwert, 0)
                End If
                'ENDE Provisorium 2006-02-17:
            End If

        Catch ex As Exception
            ' The exception text becomes FB_ErrorText. Averaging restarts from the current Wert
            ' while m_min and m_max are kept. The function returns its default 0 on every path.
            p_ErrorString = ex.ToString
            'Falls in irgend einer version beim Einlesen des Mittelwerts
            'oder beim Schreiben der Ergebnisse (ausgänge) ein Fehler
            'auftrat, ist der mittelwert trotzdem immer gleich dem
            'letzten gemessenen Wert:
            m_mittelwert = Wert
            If Wert = 0 Then
                altWert = -1   '2008-05-28: 0 bedeutet kein Ausgang, also -1
            Else
                altWert = 0
            End If
            Summe = 0
            Anzahl = 0
        End Try

    End Function
    ''' <summary>
    ''' Runs only once per instance. On WinCE it blocks until the second of DateTime.Now changes,
    ''' which can take up to one second, and then records TickCount modulo 1000 as the offset for
    ''' that second boundary.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If HasInitializedMilliSeconds Then Return
        HasInitializedMilliSeconds = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim start As Integer = 0
            Dim stunde As Integer = 0
            start = Now.Second
            Dim jetzt As Integer = start
            While start = jetzt
                jetzt = Now.Second
            End While
            ' TickCount wraps to negative values, and Mod keeps the sign, hence 1000 is added
            ' below.
            MilliSeconds_offset = (Environment.TickCount Mod 1000)
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset += 1000
            End If
            'jetzt durchstartet
        End If
    End Sub
    Private MilliSeconds_offset As Integer

    Private HasInitializedMilliSeconds As Boolean

    ''' <summary>
    ''' Counts milliseconds since the recorded second boundary, clamped to 0 through 999. For
    ''' example, with an offset of 300 and TickCount modulo 1000 at 250, the result is 1000 + 250 -
    ''' 300 = 950.
    ''' </summary>
    Private Function Milliseconds() As Integer

        Dim ms As Integer = Environment.TickCount Mod 1000
        Dim Result As Integer
        If ms < 0 Then
            ms += 1000
        End If
        If ms >= MilliSeconds_offset Then
            Result = ms - MilliSeconds_offset
        Else
            Result = 1000 + ms - MilliSeconds_offset
        End If
        If Result < 0 Then Result = 0
        If Result > 999 Then Result = 999
        Return Result
    End Function


    ''' <summary>
    ''' FB_Init and FB_Execute use this for trigger timing. On WinCE it adds the TickCount-based
    ''' sub-second count to DateTime.Now, and elsewhere it returns DateTime.Now unchanged.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Return DateTime.Now.AddMilliseconds(Milliseconds)
        Else
            Return DateTime.Now
        End If
    End Function

    ''' <summary>
    ''' Does no work and returns 0. All processing is in the parameterless FB_Execute, which uses
    ''' the descriptors stored by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function

    Public ReadOnly Property [FB_Vendor]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "A.Muster u. B.Beispiel"
        End Get
    End Property

    Public ReadOnly Property [FB_Copyright]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property [FB_Version]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property

    Public ReadOnly Property [FB_DateCreated]() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.07.20"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the Asc codes of all characters, takes the square root and rounds it to an Integer. For
    ''' example, "AB" gives 65 + 66 = 131, and the square root of about 11.45 becomes "11". An empty
    ''' string returns "" before any math.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(i, 1))
        Next
        crc = Math.Sqrt(crc)

        Return crc.ToString()
    End Function

    Public ReadOnly Property [FB_RunningTime]() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    Public ReadOnly Property [IN_Parameter_Type](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Index n describes m_IN(n + 1): index 0 is the DINT value read from m_IN(1), 1 is the
            ' reset bit in m_IN(2), and 2 is the INT trigger time in m_IN(3).
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Optional](ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                ' Only the value input reports Optional. Every other index returns False, which
                ' becomes 0 as an Integer.
                Case 0 : Return FB_Parameter_Status.Optional
            End Select
            Return False
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Description](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get

            Select Case (Index)
                ' Index -1 returns the category name "data_management" from Categories instead of
                ' a parameter description.
                Case -1 : Return Categories(CategorieType.data_management)
                Case 0 : Return "Value"
                Case 1 : Return "Reset"
                Case 2 : Return "Av.trig.time (ms)"
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Length]() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            ' Matches the three described input indices 0 to 2.
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property [Out_Parameter_Type](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                ' Odd indices are the flag bits m_Out(2), m_Out(4) and m_Out(6). Even indices are
                ' the DINT values m_Out(1), m_Out(3) and m_Out(5) that FB_Execute writes with
                ' WriteDint.
                Case 1, 3, 5 : Return "BIT"
                Case 0, 2, 4 : Return "DINT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property [Out_Parameter_Description](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "Min value"
                Case 1 : Return "Min change flank"
                Case 2 : Return "Max value"
                Case 3 : Return "Max change flank"
                Case 4 : Return "Average value"
                Case 5 : Return "Average change flank"
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property [OUT_Parameter_Optional](ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case (Index)

                ' Min and max outputs and their flags report OptionalAll, while the average pair
                ' (indices 4 and 5) and any other index report Beibehalten.
                Case 0, 1, 2, 3 : Return FB_Parameter_Status.OptionalAll


                Case Else
                    Return FB_Parameter_Status.Beibehalten
            End Select
        End Get
    End Property

    Public ReadOnly Property [Out_Parameter_Length]() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            ' Matches the six described output indices 0 to 5.
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property [FB_Condition]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property [FB_ConditionMust]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return FB_ConditionsMust.ALL
        End Get
    End Property

    Public Property [FB_LanguageID]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property [FB_Description]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language 0 returns German text, and every other ID returns English.
            Select Case Me.FB_LanguageID
                Case 0
                    Return "Min-, Max-, Mittel- Werte"
                Case 1
                    Return "Min-, Max-, Average- values"
                Case Else 'Else = Englisch
                    Return "Min-, Max-, Average- values"
            End Select
        End Get
    End Property
    Public Property [FB_Name]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name

        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property [FB_NR]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR

        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property



    ''' <summary>
    ''' m_Timeout starts at 1000 and is only stored and returned here.
    ''' </summary>
    Public Property [FB_Timeout]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property [FB_Available_in_CE]() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True

        End Get
    End Property

    Public ReadOnly Property [FB_Available_in_Win32]() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property [FB_64BitNeeded]() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property [FB_GUI]() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored, and the getter and setter share the single m_MainForm field.
    ''' </summary>
    Public Property [FB_MainForm](ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal value As Object)
            m_MainForm = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Init or FB_Execute, because both read and write all bound values
    ''' through it.
    ''' </summary>
    Public Property [VDF]() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property [CALROZO]() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property [DEBUG]() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property [VISAMVB]() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
