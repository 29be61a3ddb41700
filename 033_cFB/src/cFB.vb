' Implements a function block that publishes today's calendar data: day, month, year, weekday,
' week of year, quarter, day of year and a summer-time flag. The host hands over parameter
' descriptors through FB_Init, which copies them into m_IN and m_Out and then runs FB_Execute
' once. Each later FB_Execute call reads the clock and writes each value through the VDF interface
' to the slot described by the matching m_Out entry. VDF must be assigned before FB_Init or
' FB_Execute runs, otherwise the write throws inside the Try block and only the exception text in
' FB_ErrorText records it. The remaining properties describe the outputs, category and texts to
' the host, and the Windows CE region derives a millisecond value from TickCount for GetNow.
Imports FB_Interfaces.Lannetec

''' <summary>
''' Die Klasse cFB ist der eigentliche FunktionsBaustein.
''' Diese Klasse muss die Schnittstelle von IFB implementieren/erfüllen
''' Es gibt unterschiedliche Konstruktoren, abhängig von der Anzahl der einzugebenden Eingangsparameter
''' </summary>
''' <remarks></remarks>
Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Backing field of the VDF property; of the four service references, it is the only one
    ''' FB_Execute calls, so it is the one that must be set before execution.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    ''' <summary>
    ''' Default returned by FB_Timeout until the host assigns another value; nothing else in the
    ''' class reads it.
    ''' </summary>
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    ''' <summary>
    ''' Chooses the text of FB_Description: 0 gives German, any other value gives English.
    ''' </summary>
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    ''' <summary>
    ''' Each array holds 256 descriptors (indices 0 to 255); FB_Init copies host entries into them
    ''' by index, so a host array longer than 256 entries raises an IndexOutOfRangeException there.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB TODAY"
    Private m_IN_Parameter_Length As Integer = 0
    ''' <summary>
    ''' Eight outputs, matching the types and descriptions defined for indices 0 through 7.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 8

    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum

    ''' <summary>
    ''' The numeric values are used as indices into the Categories array below.
    ''' </summary>
    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        control = 8
        handling_input_ass = 9
    End Enum

    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer
    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Dim HilfsBit As Boolean = False
    ''' <summary>
    ''' Ausgang selects the m_Out entry currently being written and Wert holds its value; the
    ''' largest value stored in Wert is the year, which fits in an Int16.
    ''' </summary>
    Dim Ausgang As Int16 = 0
    Dim Wert As Int16 = 0
    Dim ActualDate As Date

    ''' <summary>
    ''' Jahrestag is set by the day-of-year output and set again in the summer-time branch, so the
    ''' flag does not depend on the day-of-year output being written.
    ''' </summary>
    Dim Jahrestag As Integer
    Dim Jahr As Integer
    ''' <summary>
    ''' Ordered so that each CategorieType value indexes its own name, e.g. CategorieType.timer (7)
    ''' yields "timer".
    ''' </summary>
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Private m_MainForm As Object

    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

#Region "FB_Interfaces"

    ''' <summary>
    ''' Liefert den 'Paused' Status eines FBs.
    ''' FB_Interfaces.Visam.cMODUS_Paused ->  Aktiv (Pause Modus)
    ''' FB_Interfaces.Visam.cMODUS_Running -> Aktiv (Running Modus)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    ''' <summary>
    ''' Liefert 0, wenn ein FB nicht 'threaded' arbeitet,  sondern immer execute ausgeführt werden muss.
    ''' Liefert 5, wenn der FB 'threaded' arbeitet und somit eine Wartezeit von 5 * 0,01 Sec. eingehalten werden soll.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Initialisierung des FB
    ''' </summary>
    ''' <param name="IN_P">Input-Paramter</param>
    ''' <param name="Out_P">Output-Paramter</param>
    ''' <param name="Bedingung">Bedingung des FB</param>
    ''' <remarks></remarks>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        ' Only as many entries as the host arrays hold are overwritten; any further slots keep
        ' what they held before.
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        ' Running FB_Execute straight away makes the outputs carry current values from
        ' initialisation on, without waiting for the first cycle; its return value is discarded.
        Dim img As Integer = FB_Execute()
    End Sub

    ''' <summary>
    ''' wird beim Einfügen/entfernen des FB aus/in die VBasis AWL aufgerufen
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FB_Close() Implements IFB.FB_Close
    End Sub

    ''' <summary>
    ''' wird beim Zurücksetzen der VBasis aufgerufen
    ''' </summary>
    ''' <remarks></remarks>
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Ausführung der Logik des FB. Bei Rückgabe von -1 wird der FB beendet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            ' Leaves before any output is written when FB_Paused reports -1.
            If FB_Paused = -1 Then Exit Function
            ' Snapshot used by every DatePart call below; Day, Month and Year read Now separately.
            ActualDate = Now()

            Ausgang = 1
            ' Output 1 receives the day of month (1 to 31) and is written only when its Anzahl is
            ' above 4; a smaller Anzahl leaves that output unwritten. Each block below repeats
            ' this pattern with its own threshold and passes Anzahl on to WriteBitB.
            If m_Out(Ausgang).Anzahl > 4 Then
                Wert = Day(Now)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 2
            If m_Out(Ausgang).Anzahl > 3 Then
                Wert = Month(Now)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 3
            ' Output 3 receives the four-digit year and needs an Anzahl above 15.
            If m_Out(Ausgang).Anzahl > 15 Then
                Wert = Year(Now)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 4
            If m_Out(Ausgang).Anzahl > 4 Then
                ' With Monday as first day of the week, Monday gives 1 and Sunday gives 7.
                Wert = DatePart(DateInterval.Weekday, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 5
            If m_Out(Ausgang).Anzahl > 7 Then
                ' Weeks start on Monday and the week holding January 1 counts as week 1, even if
                ' it has only a few days.
                Wert = DatePart(DateInterval.WeekOfYear, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 6
            If m_Out(Ausgang).Anzahl > 2 Then
                ' Quarter 1 to 4; the week settings passed here do not affect the quarter.
                Wert = DatePart(DateInterval.Quarter, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
            End If
            Ausgang = 7
            If m_Out(Ausgang).Anzahl > 15 Then
                ' Day of year from 1 to 366; the value is also kept in Jahrestag.
                Wert = DatePart(DateInterval.DayOfYear, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, m_Out(Ausgang).Anzahl, Wert, 0)
                Jahrestag = Wert
            End If
            Ausgang = 8

            ' Unlike the other outputs, the summer-time flag is written only when Anzahl is
            ' exactly 1, and always as a single value of 1 or 0.
            If m_Out(Ausgang).Anzahl = 1 Then
                Jahr = Year(Now)
                ' Sommerzeit
                Jahrestag = DatePart(DateInterval.DayOfYear, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                ' Day 0 of April is the last day of March. Weekday with Monday first, Mod 7, gives
                ' 0 for Sunday and 1 to 6 for Monday to Saturday, so subtracting it steps back to
                ' the last Sunday in March. Example: if March 31 is a Wednesday, Weekday gives 3
                ' and the start is March 28, a Sunday. Day 0 of November likewise yields the last
                ' Sunday in October.
                Dim dstStart1 = DateSerial(Jahr, 4, 0).DayOfYear - (Weekday(DateSerial(Jahr, 4, 0), FirstDayOfWeek.Monday) Mod 7)
                Dim dstEnde1 = DateSerial(Jahr, 11, 0).DayOfYear - (Weekday(DateSerial(Jahr, 11, 0), FirstDayOfWeek.Monday) Mod 7)
                ' Both comparisons are strict, so the flag is 1 only on days after the March
                ' switch Sunday and before the October switch Sunday; the two switch days
                ' themselves give 0.
                If Jahrestag > dstStart1 And Jahrestag < dstEnde1 Then
                    VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 0, 0)
                End If

            End If
        Catch ex As Exception
            ' Any exception, including one from a VDF call, ends the remaining writes for this
            ' cycle; its text is kept for FB_ErrorText and the function returns 0 because no
            ' return value is set.
            p_ErrorString = ex.ToString()
        End Try

    End Function

#Region "MilliSeconds Windows CE"

    Dim MilliSeconds_offset As Integer
    Dim InitMilliSeconds_Initialized As Boolean

    ''' <summary>
    ''' Runs its body once per instance, guarded by the flag. On Windows CE it busy-waits until
    ''' Now.Second changes, which can take up to one second; on other platforms MilliSeconds_offset
    ''' stays 0.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If InitMilliSeconds_Initialized Then Return
        InitMilliSeconds_Initialized = True

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim Sekunde As Integer = 0
            Dim Sekunde2 As Integer = 0
            Sekunde = Now.Second        ' erster Sekundenstand
            Sekunde2 = Sekunde
            ' warten, bis Sekunde im Zeitobjekt umspringt
            Do Until Sekunde2 <> Sekunde
                Sekunde2 = Now.Second
            Loop
            ' TickCount Mod 1000 is taken right after the second changes, so it marks where the
            ' millisecond count is zero. TickCount can be negative, and Mod then returns a
            ' negative value, to which 1000 is added.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub

    ''' <summary>
    ''' Depends on MilliSeconds_offset from InitMilliSeconds; GetNow calls InitMilliSeconds first so
    ''' the offset is in place before this runs.
    ''' </summary>
    Private Function Milliseconds() As Integer
        ' ermitteln der Millisekunden
        Dim Millisecond As Integer = System.Environment.TickCount Mod 1000
        If Millisecond < 0 Then Millisecond = Millisecond + 1000

        Dim erg As Integer
        ' The result is the distance since the recorded second boundary, modulo 1000. With an
        ' offset of 300, a reading of 450 gives 150 and a reading of 200 gives 900. Equal values
        ' give 0.
        If Millisecond >= MilliSeconds_offset Then
            erg = Millisecond - MilliSeconds_offset
        Else
            erg = 1000 + Millisecond - MilliSeconds_offset
        End If
        ' Keeps the result within 0 to 999 whatever value MilliSeconds_offset holds.
        If erg < 0 Then erg = 0
        If erg > 999 Then erg = 999
        Return erg
    End Function

    ''' <summary>
    ''' On Windows CE the count from Milliseconds is added to Date.Now, and the first call also runs
    ''' the blocking calibration in InitMilliSeconds; on other platforms Date.Now is returned
    ''' unchanged.
    ''' </summary>
    Public Function GetNow() As Date
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' WindowsCE hat eine Fehler im Datumsobjekt was die Millisekunden
            ' Angeht. Diese ist für CE's behoben
            InitMilliSeconds()
            Dim d As Date = Date.Now
            d = d.AddMilliseconds(Milliseconds())
            GetNow = d
        Else
            GetNow = Date.Now
        End If
    End Function

#End Region

    ''' <summary>
    ''' Ausführung der Logik des FB. Der Rückgabe-Wert (-1) beendet den FB. 
    ''' </summary>
    ''' <param name="IN_P">Input-Paramter</param>
    ''' <param name="Out_P">Output-Paramter</param>
    ''' <returns>wenn ungleich 0, dat FB beendet wird</returns>
    ''' <remarks></remarks>
#Disable Warning BC42302 ' XML-Kommentar: Parameter "Fehlerstring" ist im Übereinstimmungs-Element nicht vorhanden.
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
#Enable Warning BC42302 ' XML-Kommentar: Parameter "Fehlerstring" ist im Übereinstimmungs-Element nicht vorhanden.
    End Function

    ''' <summary>
    ''' liefert den Namen des Herstellers
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            FB_Vendor = "Max Mustermann"
        End Get
    End Property

    ''' <summary>
    ''' liefert den Coyright-Text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2016 Beispiel GmbH, www.beispiel.example"
        End Get
    End Property

    ''' <summary>
    ''' liefert die Version des FB
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    ''' <summary>
    ''' Liefert das Datum der FB-Erstellung
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1    ' Kostenfrei
        End Get
    End Property

    ''' <summary>
    ''' Berechnet die Quadrat-Wurzel der einzelnen Buchstaben addiert
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        ' An empty string yields an empty result rather than "0".
        If t.Length = 0 Then Return ""
        Dim icrc As Integer
        ' Sums the character codes of all characters, e.g. "AB" gives 65 + 66 = 131. The sum is an
        ' Integer, so an extremely long string would overflow and throw.
        For i As Integer = 0 To t.Length - 1
            icrc += Asc(t.Substring(i, 1))
        Next

        ' Math.Sqrt returns a Double, and assigning it to an Integer rounds to the nearest whole
        ' number: 131 gives about 11.45, so the result is "11".
        icrc = Math.Sqrt(icrc)
        Return icrc.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Every index yields "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get


            Select Case Index
                Case 0
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indices 0 and 1 report 2, every other index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 asks for the category rather than a parameter, answered from Categories with the
    ''' timer entry.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get

#Disable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
            Select Case Index
                Case -1                     ' -1 refers to Category
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "Start"
                Case Else
                    Return ""
            End Select
#Enable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            ' Reports zero input parameters, so the host is told the block takes no inputs.
            IN_Parameter_Length = m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Year (index 2) and day of year (index 6) are INT because their values can exceed a
            ' byte; index 7, the summer-time flag, is a single BIT.
            Select Case Index
                Case 0
                    Return "BYTE"
                Case 1
                    Return "BYTE"
                Case 2
                    Return "INT"
                Case 3
                    Return "BYTE"
                Case 4
                    Return "BYTE"
                Case 5
                    Return "BYTE"
                Case 6
                    Return "INT"
                Case 7
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
#Disable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
            Select Case Index
                Case 0
                    Return "Day"
                Case 1
                    Return "Month"
                Case 2
                    Return "Year"
                Case 3
                    Return "Weekday"
                Case 4
                    Return "WeekofYear"
                Case 5
                    Return "Quarter"
                Case 6
                    Return "DayOfYear"
                Case 7
                    Return "Summertime"

                Case Else
                    Return ""
            End Select
#Enable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
#Disable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
            ' Every output index, listed or not, reports 0.
            Select Case Index
                Case 0
                    Return 0
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case 6
                    Return 0
                Case 7
                    Return 0


                Case Else
                    Return 0
            End Select
#Enable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
        End Get
    End Property

    ''' <summary>
    ''' Returns m_Out_Parameter_Length, which is 8 and matches the eight described output indices.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Out_Parameter_Length = m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' The value is stored and returned as given; FB_Execute does not consult it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property


    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
#Disable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
            ' Any language ID other than 0 falls back to the English text.
            Select Case m_LanguageID
                Case 0              ' deutsch
                    Return "Tagesinfo heute"
                Case 1              ' english
                    Return "day info today"
                Case Else           ' default english
                    Return "day info today"
            End Select
#Enable Warning BC42105 ' Return-Anweisung wird kein Funktion zugeordnet
        End Get
    End Property
    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Integer)

            m_FB_NR = Value
        End Set
    End Property
    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            FB_Timeout = m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False    ' not needed here
        End Get
    End Property

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The Form argument is ignored; a single stored object is returned and replaced whatever is
    ''' passed.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            FB_MainForm = m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Init, because FB_Init immediately calls FB_Execute, which writes
    ''' through this reference.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored and returned only; no calculation in this class uses it.
    ''' </summary>
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
#End Region
End Class
