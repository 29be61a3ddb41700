' Implements a host-loaded timer-switch function block. Each FB_Execute call reads a calendar and
' per-day-type switching profiles from one integer array reached through VDF at input descriptor
' 1. It writes the value active now back into that array and onto up to six outputs. The host must
' assign VDF and then call FB_Init, which copies the input and output descriptors into m_IN and
' m_Out, checks the array length and seeds default slots; FB_Execute works only from those stored
' copies. SpeicherStatus persists between calls, so the edge, leap-year and pulse outputs fire
' only when the chosen value changes.
Imports FB_Interfaces
Imports FB_Interfaces.intEnum_App.CALROZOMessages
Imports FB_Interfaces.intEnum_Visam.VDFInformation
Imports System.Runtime.InteropServices
Imports System.Threading

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    'Properties die der VISAM Client anfordert

    ' mandantory Properties
    ' --> siehe unten

    Private m_VDF As FB_Interfaces.Lannetec.IVDF

    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK

    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ' Beginn Eigendefinition
    Private m_Timeout As Integer = 1000 '1 s
    ' Modus der Ausführung des Cores (je nach angegebenem Mode wird diese Funktion dann entweder
    ' in einem eigenen Thread ausgeführt oder die DLL.fb_execute in einem Thread aufgerufen.
    ' 0 = Automode
    ' 1 = Cyclic Mode
    ' 2 = IDLE MOde
    ' 3 = No OCCASIONS
    Private m_Modus As Integer = 0
    ' Errorcode == 0 --> alles OK
    Private m_Error As Integer
    ' Fehlerstring wird bei Error != 0 gesetzt und sollte vom Client abegfragt werden
    Private m_Fehlerstring As String
    ' true wird gesetzt wenn sich ein Kommando noch in Bearbeitung befindet
    Private m_BinNochDran As Boolean
    ' löst immer eine Ausgabemeldung aus, unabhängig vom Meldefilter!
    Private Helper As Boolean
    ' Fehlertext immer direkt in englisch setzen
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    ''' <summary>
    ''' Each array has 256 slots (0 to 255). FB_Init copies the host's PV descriptors into them, and
    ''' FB_Execute reads only slot 1 of m_IN and slots 1 to 6 of m_Out, checking each output's
    ''' Anzahl before writing to it.
    ''' </summary>
    Private m_IN(255) As Visam.IFB.PV_Struct
    Private m_Out(255) As Visam.IFB.PV_Struct

    ''' <summary>
    ''' Reported through FB_Name and included in the FB_Init error texts; the host may overwrite it
    ''' through the FB_Name setter.
    ''' </summary>
    Private m_Name As String = "CALLARO FB Timer_switch"
    ''' <summary>
    ''' Returned unchanged by IN_Parameter_Length and Out_Parameter_Length, so these counts must
    ''' stay in step with the index cases answered by the IN_ and Out_Parameter properties.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 1
    Private m_Out_Parameter_Length As Integer = 6

    ' Ende Eigendefinition

    Private SpeicherStatus As Integer
    ''' <summary>
    ''' Shared hand-over buffer: FB_Init fills it before starting a thread on ShowMSG_Error, and
    ''' that thread reads the field when it runs, not a copy taken at start.
    ''' </summary>
    Private strMessageboxtext As String = ""
    ''' <summary>
    ''' A value of -1 makes FB_Execute return at once; FB_Reset sets it back to 0.
    ''' </summary>
    Private p_FB_Paused As Integer
    ''' <summary>
    ''' Holds the full exception text from the last failed FB_Execute. Nothing in this class clears
    ''' it, but the host can through the FB_ErrorText setter.
    ''' </summary>
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Scratch values for the leap-year output, recomputed from the current year each time the
    ''' switch value changes.
    ''' </summary>
    Private Jahr As Integer
    Private noleapyear As Short
    Private m_MainForm As Object

    ''' <summary>
    ''' The explicit value 30 restarts the numbering, so FB_Startabgeschlossen is 31 and FB_LAST is
    ''' 36; no member takes a value from 15 to 29.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition = 0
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
        FB_Bildwechsel = 30   'unique
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum


    ''' <summary>
    ''' The member values (none = 0 up to handling_input_ass = 9) index Categories, so both lists
    ''' must keep the same order; timer is 7 and selects "timer".
    ''' </summary>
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

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", _
    "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get
            Return p_FB_Paused
        End Get
        Set(ByVal value As Integer)
            p_FB_Paused = value
        End Set
    End Property



    ''' <summary>
    ''' Returns 0 to the host on every read; no thread is started anywhere in this class for
    ''' execution.
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0 '-1 Thread des FBs
        End Get
    End Property


    ''' <summary>
    ''' Precondition: VDF must already be set, because both length checks call into it. A descriptor
    ''' array longer than 256 entries overflows m_IN or m_Out and throws. A failed check only shows
    ''' a message and returns, and the descriptors already copied stay in place.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        ' Initial allen PVs zuweisen

        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' Both checks go through m_IN(1), so the table must be the second input descriptor. The
        ' message runs on its own thread so that FB_Init returns without waiting for the modal box
        ' to close.
        If VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) = 0 Then
            strMessageboxtext = "FB INIT Failed, no Timer Array at Input 1" + vbCrLf + FB_Name + vbCrLf + FB_Version + vbCrLf + IN_P(1).GR.ToString + "/" + IN_P(1).PV.ToString
            Dim THShowMSG_Error As New System.Threading.Thread(AddressOf ShowMSG_Error)
            THShowMSG_Error.Start()
            Exit Sub
        End If


        ' FB_Execute reads up to index 1930 (day type 15, 23rd entry: 1838 + 92), so a length of
        ' 1938 or more keeps every read inside the array.
        If VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) < 1938 Then
            strMessageboxtext = "FB INIT Failed, Timer Array must be at least 1940 Words long" + vbCrLf + FB_Name + vbCrLf + FB_Version + vbCrLf + IN_P(1).GR.ToString + "/" + IN_P(1).PV.ToString
            Dim THShowMSG_Error As New System.Threading.Thread(AddressOf ShowMSG_Error)
            THShowMSG_Error.Start()
            Exit Sub
        End If

        ' Default Values
        Dim Offset As Integer = 0

        ' Seeds one slot per day type at Offset = 335 + 100*I, which is three below that type's
        ' base iWOT in FB_Execute (438 + 100*(I-1)). For example, I = 1 writes 1 to index 435 and
        ' I = 15 writes 15 to index 1835. This runs on every FB_Init that passes the checks and
        ' overwrites whatever those slots held.
        For I As Integer = 1 To 15
            Offset = 335 + (I * 100)

            VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, Offset, I)
        Next
    End Sub

    ''' <summary>
    ''' Shows the shared text as an information box; whoever starts it must set strMessageboxtext
    ''' first.
    ''' </summary>
    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Runs on the thread that FB_Init starts, so the blocking MsgBox does not hold up the host's
    ''' init call.
    ''' </summary>
    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements Visam.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Clearing FB_Paused from -1 lets FB_Execute run again; no return value is assigned, so the
    ''' host gets 0.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
        FB_Paused = 0
    End Function

    ''' <summary>
    ''' Runs one cycle against the table at input 1, using index 10 as override, index 2 as last day
    ''' type, index 1 for a status code (0, 1, 2 or 4) and index 0 as a mirror of the chosen value.
    ''' Any exception is caught and its text stored in p_ErrorString. No path assigns the result, so
    ''' the function always returns 0.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Dim UhrZeit As Integer
        Dim OverrideWert As Integer
        Dim DayIs As Integer
        Dim aktWOT As Integer

        Dim iWOT As Integer

        Dim ZSArrayStartpos As Integer


        Try

            If FB_Paused = -1 Then Exit Try
            If VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) = 0 Then Exit Try

            UhrZeit = 0

            OverrideWert = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, 10)
            DayIs = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, 2)

            ' The calendar has 33 slots per month, one per day. Month 3, day 5 gives 20 + 2*33 + 4
            ' = 90; month 12, day 31 gives 20 + 11*33 + 30 = 413, the highest calendar index read.
            ZSArrayStartpos = 20 + ((Month(Now()) - 1) * 33) + (Day(Now()) - 1)

            aktWOT = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, ZSArrayStartpos)

            Dim iDayItIs As Integer = 0

            ' Calendar code 0 follows the real weekday (Monday = 1 to Sunday = 7), code 1 gives 0,
            ' and codes 2 to 9 map to day types 8 to 15. Any other code leaves iDayItIs at 0 and
            ' takes the same path as code 1.
            Select Case aktWOT
                Case 0
                    iDayItIs = Weekday(Now, FirstDayOfWeek.Monday)
                Case 1
                    iDayItIs = 0
                Case 2
                    iDayItIs = 8
                Case 3
                    iDayItIs = 9
                Case 4
                    iDayItIs = 10
                Case 5
                    iDayItIs = 11
                Case 6
                    iDayItIs = 12
                Case 7
                    iDayItIs = 13
                Case 8
                    iDayItIs = 14
                Case 9
                    iDayItIs = 15
            End Select
            ' status update

            If iDayItIs <> DayIs Then
                ' set changeflag
                VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 2, iDayItIs)
            End If

            ' end status update


            If OverrideWert <> 0 Then
                ' A nonzero override at index 10 takes precedence over the calendar: status 0 is
                ' written, and no outputs or edge logic run this cycle. Index 2 has already been
                ' updated above.
                VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 1, 0)
                Exit Try
            End If


            ' Day type 0 writes status 1 and also skips the outputs and edge logic, so
            ' SpeicherStatus keeps its old value.
            If iDayItIs = 0 Then
                VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 1, 1)
                Exit Try
            End If

            If OverrideWert = 0 Then

                ' The profile base is 438 plus 100 per day type, so type 3 gives 638 and type 15
                ' gives 1838. The mode word sits two below the base.
                iWOT = (iDayItIs - 1) * 100
                iWOT = iWOT + 438

                'Prüfen, ob der Overridetyp auf Zeitschalter steht
                Dim ZSModus As Integer

                ZSModus = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, iWOT - 2)

                ' Mode 0 writes status 4 and evaluates the time profile. Any other mode writes
                ' status 2 and leaves UhrZeit at 0, which the edge logic below then compares.
                If ZSModus = 0 Then
                    VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 1, 4)
                Else
                    VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 1, 2)
                End If

                ' nachfolgender Career 
                If ZSModus = 0 Then
                    ' The value at the base offset applies before the first switching time, or
                    ' when the first time slot holds 0 or less.
                    UhrZeit = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, iWOT)

                    Dim CalcZeit As Integer
                    Dim Timelinecheck As Integer
                    Dim linehour As Integer
                    Dim lineminute As Integer


                    Dim jetzt As DateTime = System.DateTime.Now
                    linehour = jetzt.Hour
                    lineminute = jetzt.Minute

                    ' Minutes since midnight (0 to 1439), the unit the profile times are compared
                    ' in; 13:45 gives 825.
                    CalcZeit = (linehour * 60) + lineminute


                    ' Entries are four words apart, and the value at base + 4k applies from the
                    ' time stored at base + 4k - 2. Trace with base 438, time 480 at index 440 and
                    ' time 1020 at index 444: at 07:30 (450) the first check hits and UhrZeit =
                    ' item 438. At 09:00 (540) the first pass takes item 442, and 540 < 1020 then
                    ' stops with item 442. A time of 0 or less ends the list.
                    For I As Integer = 1 To 23

                        'For Time from 00:00 to next DB time
                        Timelinecheck = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, iWOT + (I * 4) - 2)

                        If Timelinecheck <= 0 Then Exit For

                        If CalcZeit < Timelinecheck Then
                            UhrZeit = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, iWOT + ((I - 1) * 4))

                            Exit For
                        Else
                            UhrZeit = VDF.ReadArrayItem(m_IN(1).GR, m_IN(1).PV, iWOT + (I * 4))
                        End If
                    Next

                    ' Index 0 mirrors the chosen value. Outputs 1 and 2 are written only when the
                    ' host bound them: Anzahl > 0 for output 1 and Anzahl > 15 for output 2.
                    VDF.WriteArrayItem(m_IN(1).GR, m_IN(1).PV, 0, UhrZeit)
                    If m_Out(1).Anzahl > 0 Then
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, UhrZeit, 0)
                    End If

                    If m_Out(2).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, iDayItIs, 0)
                    End If
                End If
            End If

            ' Zeitschaltuhr ist aktualisiert

            ' Zeitschaltuhr-flankenauswertung
            'requires a new cycle on the callaro card to work properly
            If SpeicherStatus <> UhrZeit Then
                ' Zeitschaltuhr hat neue Uhrzeit erreicht
                ' Flanken retriggern

                If m_Out(3).Anzahl > 0 Then
                    ' SpeicherStatus keeps the last value across calls, so this block runs only on
                    ' cycles where the value differs. That includes the first cycle with a nonzero
                    ' value, since the field starts at 0. The bit at m_Out(3).Offset is set to 1,
                    ' and nothing in this class clears it.
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                End If

                ' Stored before the optional outputs, so an exception in them does not repeat this
                ' edge on the next cycle.
                SpeicherStatus = UhrZeit
                If m_Out(4).Anzahl = 1 Then
                    Jahr = Year(Now)
                    ' noleapyear is 1 for years not divisible by 4 and for century years not
                    ' divisible by 400, and 0 otherwise. The bit at m_Out(4).Offset receives it
                    ' only when that output has exactly one element.
                    If ((Jahr Mod 4 = 0) And (Jahr Mod 100 = 0)) Then
                        If (Jahr Mod 400 = 0) Then
                            noleapyear = 0
                        Else
                            noleapyear = 1
                        End If
                    Else
                        If (Jahr Mod 4 = 0) Then
                            noleapyear = 0
                        Else
                            noleapyear = 1
                        End If
                    End If
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, noleapyear, 0)
                End If


                If m_Out(5).Anzahl > 15 Then
                    ' The value itself selects the bit number, so only values 0 to 16 set a bit;
                    ' other values change nothing on outputs 5 and 6. Bits set on output 5 are not
                    ' cleared in this class.
                    If UhrZeit >= 0 And UhrZeit < 17 Then
                        VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, UhrZeit, 1, 1, 0)
                    End If
                End If
                If m_Out(6).Anzahl > 15 Then
                    If UhrZeit >= 0 And UhrZeit < 17 Then
                        VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, UhrZeit, 1, 1, 0)
                    End If
                End If
                Exit Try
            End If


            ' Reached only when the value is unchanged. The whole output 6 word is reset to 0, so
            ' a bit set on a change lasts until the next unchanged cycle, while output 5 keeps its
            ' bits.
            If m_Out(6).Anzahl > 15 Then
                VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, 0, 0)
            End If

        Catch ex As Exception
            ' Only the text is kept and the method still returns 0, so the host must read
            ' FB_ErrorText to notice a failure.
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' This overload has an empty body and returns 0. The table logic lives in the parameterless
    ''' FB_Execute, which works from the descriptors stored by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "J.Miller, K.Weber"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2021 Example GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.1.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2021.09.02"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and stores it in an Integer, which rounds to
    ''' the nearest whole number. For example, "AB" gives 65 + 66 = 131, root about 11.45, result
    ''' "11". An empty string returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        If (t.Length = 0) Then
            Return ""
        End If
        Dim y As Integer
        For x As Integer = 0 To t.Length - 1
            y += Asc(t.Substring(x, 1))
        Next
        y = Math.Sqrt(y)
        Return y.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the only ARRAY INT, index 1 is INT, and every other index, negative ones
    ''' included, falls to BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "ARRAY INT"
                Case 1
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name instead of a parameter text, here Categories(7) =
    ''' "timer".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "Array of INT"
                Case 1
                    Return ""
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Six explicit types for indices 0 to 5, the count given by m_Out_Parameter_Length; any other
    ''' index falls back to BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "BIT"
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "status Value"
                Case 1
                    Return "day"
                Case 2
                    Return "status update"
                Case 3
                    Return "no leap year"
                Case 4
                    Return "state flanks"
                Case 5
                    Return "state pulse"

                Case Else
                    Return ""
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Every index, listed or not, returns 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 0
                Case 1
                    Return 0

                Case 2
                    Return 0
                Case 3
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' The getter returns 3 whatever was set; the setter only stores the value into m_Condition.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return 3
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            Return 3
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Language 0 gives the German text; 1 and any other ID give the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Zeitschalter"
                Case 1
                    Return "timer switch "
                Case Else
                    'English
                    Return "timer switch "
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned by the host before FB_Init or FB_Execute, which call into it for every read
    ''' and write of the table and outputs.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property


End Class
