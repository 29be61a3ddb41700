Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
''' <summary>
''' Beispiel FB welches die FB - Bedingungen zum vorgeschriebenen Zeitpunkt aufruft.
''' </summary>

Public Class cFB
	Implements FB_Interfaces.Lannetec.IFB


#Region "Class Member"

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0

    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    ' Spracheinstellungen
    Dim m_LanguageID As Integer


    ' Bedingungen 
    Dim m_Condition As Integer

    ' Laufzeit vom FB
    Dim m_FB_RunningTime As Long

    ' FB - Nummer
    Dim m_FB_NR As Integer

    ' Inputparameter
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    ' Outputparameter
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Dim m_Name As String = "CALLARO FB Heartbeat"

    ''' <summary>
    ''' These are the counts reported to the runtime. Execute reads m_IN(1) to m_IN(3) and m_Out(1)
    ''' to m_Out(2).
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 3
    Dim m_Out_Parameter_Length As Integer = 2

    ' utility variables used by the FB itself

    Dim OnBit As Integer
    Dim OffBit As Integer
    Dim onZaehler As Integer
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    Dim HilfsBit As Boolean = False
    Dim Nachlauf As Boolean = False
    Dim TonMerker As Boolean = False
    ''' <summary>
    ''' The default of 1000 tenths gives 100 s. It applies until a constant or PV value is read.
    ''' </summary>
    Dim ON_Zeitwert As Integer = 1000 ' 100 s : 1 = 0,1s
    Dim OFF_Zeitwert As Integer = 1000 ' 100 s : 1 = 0,1s
    Dim Anzahl_ON As Integer = 0
    Dim StartTime As Date
    Dim MilliSeconds_offset As Integer

    'Kategorien des FB ( Reihenfolge !!! )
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
    ''' <summary>
    ''' The order must match CategorieType, because an enum value is used as the index into this
    ''' array (impulse_signal_gen = 5).
    ''' </summary>
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", _
                                                    "converter", "impulse_signal_gen", "management_ratios", _
                                                    "timer", "control", "handling_input_ass"}
#End Region

#Region "Interface Members"

    ' FB_Errortext
    ' Enthält einen Text (nicht lokalisierten anglo-amerikanischen Text) der bei Booleschen FB - Rückgabewert = FALSE bzw. 0
    Public Property FB_ErrorText() As String Implements Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ' Zustand vom FB - Test
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    'FB Methode für den Eintritt in die Funktion
    ' einmal aufgerufen nach jedem Start.
    Public Sub FB_Init(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, _
                       ByVal Bedingung As Integer) Implements Lannetec.IFB.FB_Init

        Dim i As Integer
        ' Both arrays hold 256 entries, indices 0 to 255. A longer parameter array would throw
        ' here.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    'FB Methode für Aktionen die am Ende jedes Testfalls ausgeführt werden
    Public Sub FB_Close() Implements Lannetec.IFB.FB_Close


    End Sub

    ' FB - Methode für den Reset als Rückgabewert wird ein Boolean erwartet
    ' die FB - Management - Ablaufsteuerung setzt die FB - LaufZeit hiermit je nach Rückgabewert auf 0
    ' bei FB_Reset gab es noch keine Parameterübergabe
    Public Function FB_Reset() As Integer Implements Lannetec.IFB.FB_Reset

    End Function

    ' FB - Methode zum Ausführen des FB als Rückgabewert wird ein Boolean erwartet
    ' vom Rückgabewert ist die Ablaufsteuerung vom Management
    ' abhängig.
    Public Function FB_Execute() As Integer Implements Lannetec.IFB.FB_Execute
        Try
            ' Hier der FB
            If FB_Paused = -1 Then
                Exit Function
            End If

            ' This defaults to running, so when no stop bit is connected (Anzahl = 0) the pulse
            ' generator always runs.
            TonMerker = True

            If m_IN(1).Anzahl > 0 Then
                ' A stop bit reading 1 takes the Else branch below, which forces the output off
                ' and resets the phase flags.
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    TonMerker = False
                Else
                    TonMerker = True
                End If
            End If

            If TonMerker Then
                'FB aktiv

                ' ON Zweig
                If OnBit = 0 And OffBit = 0 Then

                    ' OnBit = 0 and OffBit = 0 means a new cycle starts. Setting OnBit here means
                    ' this block runs once per pulse, which is where the pulse is counted.
                    OnBit = -1
                    ' Wert 1 aus Userinterface
                    If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                        ' A non-empty constant from the user interface takes precedence over a
                        ' connected PV. The string is converted implicitly to Integer.
                        ON_Zeitwert = m_IN(2).Konstante
                    Else
                        ' Anzahl > 15 is treated as an integer PV connection. If there is neither
                        ' a constant nor a PV, the previous value is kept, which starts at 1000
                        ' (100 s).
                        If m_IN(2).Anzahl > 15 Then ' PV ?
                            ON_Zeitwert = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
                        End If
                    End If

                    ' Ausgang ON
                    If m_Out(1).Anzahl = 1 Then
                        ' The heartbeat output is written only when exactly one bit is connected
                        ' (Anzahl = 1).
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If

                    onZaehler = onZaehler + 1
                    ' This keeps the count within the signed 16-bit range. After 32767 the next
                    ' pulse writes 0.
                    If onZaehler > 32767 Then
                        onZaehler = 0 ' hier Problem der Überlauf !
                    End If

                    ' The count is written only to an integer PV connection, using the same Anzahl
                    ' > 15 test as the inputs.
                    If m_Out(2).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, onZaehler, 0)
                    End If

                    ' Endezeit
                    StartTime = GetNow()
                    ' Times are in tenths of a second, so a value of 15 gives an end time 1500 ms
                    ' from now.
                    StartTime = StartTime.AddMilliseconds(ON_Zeitwert * 100)

                End If

                ' This is not an ElseIf, so the end-time check also runs in the same call that
                ' started the ON phase.
                If OnBit = -1 And OffBit = 0 Then
                    ' Prüfe Endezeit
                    If Date.Compare(GetNow(), StartTime) > 0 Then
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If
                        OnBit = 0
                        OffBit = -1

                        ' OFF Zweig

                        If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                            OFF_Zeitwert = m_IN(3).Konstante
                        Else
                            If m_IN(3).Anzahl > 15 Then
                                OFF_Zeitwert = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                            End If
                        End If

                        ' A zero or negative OFF value becomes 1, so the OFF phase lasts at least
                        ' 100 ms.
                        If OFF_Zeitwert < 1 Then
                            OFF_Zeitwert = 1
                        End If

                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(OFF_Zeitwert * 100)


                    End If
                End If

                ' When the OFF time has passed, both flags return to 0. The next call then enters
                ' the ON block, which counts the pulse and starts its timing.
                If OffBit = -1 Then
                    If Date.Compare(GetNow(), StartTime) > 0 Then
                        OnBit = 0
                        OffBit = 0
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                        End If
                    End If
                End If

            Else
                ' Stopping clears both phase flags, so releasing stop starts a new ON phase at
                ' once, and that phase is counted.
                OnBit = 0
                OffBit = 0
                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If
            End If


        Catch ex As Exception
            ' Exceptions are stored in FB_ErrorText. No return value is assigned, so FB_Execute
            ' returns 0 on every path.
            p_ErrorString = ex.ToString
        End Try

    End Function

#Region "Date & Time functions"
    ' correct version of the .net function for Now() (solves the tenth of a second missing problem that occurs at runtime by fast looping)

    Private Sub InitMilliSeconds()
        ' Static locals in an instance method are kept per instance, so each FB instance
        ' calibrates once, on its first GetNow call.
        Static bGetNowInitialized As Boolean
        If bGetNowInitialized Then
            Return
        End If
        bGetNowInitialized = True

        ' On WinCE this busy-waits until Now.Second changes, then records TickCount mod 1000 at
        ' that boundary, so sub-second time is measured from a whole-second edge. The first call
        ' can block for up to one second.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim nFirstSecond As Integer = 0
            Dim nFirstSecondRead As Integer = 0
            nFirstSecond = Now.Second
            nFirstSecondRead = nFirstSecond
            Do
                nFirstSecondRead = Now.Second
            Loop While nFirstSecondRead = nFirstSecond

            ' Environment.TickCount turns negative after its signed 32-bit wrap, and Mod then
            ' yields a negative remainder. Adding 1000 keeps the offset in 0 to 999.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If
    End Sub

    Private Function Milliseconds() As Integer
        ' Example: with offset 300, tick 1250 gives 250, which is not above 300, so the result is
        ' 1000 + 250 - 300 = 950 ms. Tick 1700 gives 700 - 300 = 400 ms.
        Dim nTickCount As Integer = Environment.TickCount Mod 1000
        If nTickCount < 0 Then
            nTickCount = nTickCount + 1000
        End If
        Dim nMilliSeconds As Integer
        If nTickCount >= MilliSeconds_offset Then
            nMilliSeconds = nTickCount - MilliSeconds_offset
        Else
            nMilliSeconds = 1000 + nTickCount - MilliSeconds_offset
        End If

        ' The clamp to 0..999 keeps the added part below one second, so GetNow never moves into
        ' the next second.
        If nMilliSeconds < 0 Then
            nMilliSeconds = 0
        ElseIf nMilliSeconds > 999 Then
            nMilliSeconds = 999
        End If

        Return nMilliSeconds
    End Function

    ' please instead of "Now" call "GetNow()" in your FB's code
    Public Function GetNow() As Date
        ' On WinCE the sub-second part is rebuilt from the tick counter and added to Date.Now. On
        ' other platforms Date.Now is used as is.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            GetNow = Date.Now

            GetNow = GetNow.AddMilliseconds(Milliseconds)

        Else
            GetNow = Date.Now
        End If
    End Function

#End Region

    ' FB - Methode zum Ausführen des FB als Rückgabewert wird ein Boolean erwartet
    ' vom Rückgabewert ist die Ablaufsteuerung vom Management
    ' abhängig.
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Lannetec.IFB.FB_Execute

    End Function

    ' FB - Methoden für die Anpassung   ---------------------------------------------------

    ' Property für den Versionsersteller der Klasse
    ReadOnly Property FB_Vendor() As String Implements Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    ' Property für das Copyright
    ReadOnly Property FB_Copyright() As String Implements Lannetec.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2018 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    ' Property für die Version
    ReadOnly Property FB_Version() As String Implements Lannetec.IFB.FB_Version
        Get
            FB_Version = "1.0.5"
        End Get
    End Property

    ' Property für die Fbs Erzeugung['created damit identifizierbar ist in Zukunft
    ReadOnly Property FB_DateCreated() As String Implements Lannetec.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2018.09.10"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Lannetec.IFB.FB_IsLicensed
        Get
            FB_IsLicensed = 1 ' 1 es handelt sich um Freeware
        End Get
    End Property

    ' FB - CRC
    Public Function FB_CRC(ByVal t As String) As String Implements Lannetec.IFB.FB_CRC
        ' An empty string returns an empty string rather than "0".
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim sum As Integer
        For i = 0 To t.Length - 1
            ' This sums the character codes from Asc, which uses the ANSI code page.
            sum = sum + Asc(t.Substring(i, 1))
        Next
        ' Math.Sqrt returns a Double, and assigning it to an Integer rounds it. Example: "AB"
        ' gives 65 + 66 = 131, whose square root 11.45 becomes 11.
        sum = Math.Sqrt(sum)
        Return sum.ToString
    End Function

    ' FB - Property die die Ausführungszeit für den FB enthält
    ReadOnly Property FB_RunningTime() As Long Implements Lannetec.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    ' Inputparameter ( Konstanten )
    ' Codierung der Parameter 

    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "INT"
                Case 2 : Return "INT"
                Case 3 : Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ' Konstante
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 1
                    Return 2
                Case 2 'KonstanteX
                    Return 2
                Case Else 'Input PV am InputButton ändern ansonsten Name ändern und Speichern
                    Return 0
            End Select
        End Get
    End Property

    ' Beschreibung der Parameter 
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 returns the category name rather than a parameter description.
                Case -1 : Return Categories(CategorieType.impulse_signal_gen)
                Case 0
                    Return "stop"
                Case 1 : Return "ON time 0.1s"
                Case 2 : Return "OFF time 0.1s"
                Case 3 : Return "-"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ' FB - Property die die Anzahl der Input - Parameter enthält
    ReadOnly Property IN_Parameter_Length() As Integer Implements Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ' Outputparameter 
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Heartbeat"
                Case 1
                    Return "HB count"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ' FB - Property die die Anzahl der Output - Parameter enthält
    ReadOnly Property Out_Parameter_Length() As Integer Implements Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ' Bedingungen
    Private Enum Conditions As Integer
        FB_No_condition = 0                         ' keine Bedingung
        FB_Zyklisch                                 ' bei jedem Statusuebergabe (auch eindeutig vom FB abgefragt werden, ob eine bestimmte Bedingung zuzutreffen hat)
        FB_VDF_BEDINGUNG                            ' bei jeder VDF-Aenderung an der geoeffneten Messung
        FB_Sekuendlich                              ' sekundlich, z.B. Uhrzeit <hh:mm:ss>
        FB_Sekuendlich_10                           ' 10-Sekunden Takt, z.B. Uhrzeit <hh:mm:(0,10,20,30)>
        FB_Minütlich                                ' minutlich, z.B. Uhrzeit <hh:mm>
        FB_Minütlich_5                              ' 5 Minuten Takt, z.B. Uhrzeit <hh:mm:(00,05,10,15,20,..)>
        FB_Minütlich_10                             ' 10 Minuten Takt, z.B. Uhrzeit <hh:mm:(00,10,20,..)>
        FB_Minütlich_15                             ' 15 Minuten Takt, z.B. Uhrzeit <hh:mm:(00,15,30,..)>
        FB_Stündlich                                ' stuendlich, z.B. Uhrzeit <hh:>
        FB_Tageswechsel                             ' Tageswechsel
        FB_TagesAbschluss                           ' Messungsabschluss
        FB_Wochenwechsel                            ' Wochenwechsel
        FB_Monatswechsel                            ' Monatswechsel
        FB_Jahreswechsel                            ' Jahreswechsel
        ''' <summary>
        ''' Values 15 to 29 are skipped. The members after this one continue from 31, so
        ''' FB_Startabgeschlossen = 31 and FB_LAST = 36.
        ''' </summary>
        FB_Bildwechsel = 30                         ' ACHTUNG: wird Bildwechsel ausgeloest, wird vor der Ausfuehrung von FB_Init die alte Messung abgeschlossen und eine neue geoeffnet, also nicht der FB_Init der neue Messung durchlaufen, sondern
        ' Bildvorbereitung und die Prozessdaten des Operators gehoeren noch zur alten Messung, FB_Init, Hauptprogramm und Bild gehoeren schon
        ' zur neuen Messung.
        ' Abstellen durch FB_Paused = TRUE, die sehr performant ist. Selbstredend wird diese nur FB_Init aufgerufen, also nicht zyklisch. Einmal z.B. Buttonklick
        ' auf eigenes Steuerbild. Dort FB_Paused = FALSE. Das entspricht die Bedingung der FB_Aktivierung.
        FB_Startabgeschlossen                       ' einmalig nach Programmstart, NACHDEM er vollständig hochgefahren ist.
        FB_Beenden                                  ' vor dem Beenden, nur einmal nach Aktion Beenden.
        FB_FehlerCALROZO                                ' Laufzeit Fehler aus FB-Interface "FB_Error" ausgeloest worden.
        FB_Feldeingabe                              ' kein direkter Aufruf, fuer eigene FB-Eingabebearbeitung in der Feldklasse (statusabhaengig)
        FB_LayerÄnderung                            ' Aufruf nach Anwahl bestimmter Buttonmenüs, 1. Erst das alte Bild, dann erst das neue Bild.
        FB_LAST                                     ' markierender Eintrag für Programmierung
    End Enum

    ' Bedingungen die der FB fordert ( optional ) für den Aufruf meistens Zyklisch
    ReadOnly Property FB_ConditionMust() As Integer Implements Lannetec.IFB.FB_ConditionMust
        Get
            ' Returns 1 (FB_Zyklisch), so Execute is polled cyclically, and that polling drives
            ' all the pulse timing.
            FB_ConditionMust = Conditions.FB_Zyklisch
        End Get
    End Property

    'Runtime
    Public Property FB_Condition() As Integer Implements Lannetec.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set

    End Property

    ' Sprache des FB: 0 = DE, 1 = EN
    Public Property FB_LanguageID() As Integer Implements Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements Lannetec.IFB.FB_Description
        Get
            ' Any language ID other than 0 falls back to English.
            Select Case m_LanguageID
                Case 0 ' DE
                    Return "Lebenzeichen Taktgeber"
                Case 1 ' EN
                    Return "Heartbeat pulse"
                Case Else
                    Return "Heartbeat pulse"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements Lannetec.IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    '27.10.10 zugefügt
    Public Property FB_NR() As Integer Implements Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ' Beschreibung Property
    ReadOnly Property FB_Available_in_CE() As Boolean Implements Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ' Beschreibung Property
    ReadOnly Property FB_Available_in_Win32() As Boolean Implements Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ' Beschreibung Property 14.07.2011
    ReadOnly Property FB_64BitNeeded() As Boolean Implements Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored. Get and Set use one shared field.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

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

#End Region

End Class
