' Keeps up to sixteen pairs of REAL process values in step in both directions. On each FB_Execute
' call it reads every configured input/output pair through VDF and compares each side against
' per-pair backups to see which side changed since the last cycle. It then writes the changed
' value to the other side. FB_Init must run first to copy the host's parameter structures into
' m_IN and m_Out and to start the change timers; the delay at slot 1 is resolved once, on the
' first Execute. After each copy, GetNow with the delay sets a hold time during which further
' changes on that side are not taken, while the remaining members describe the parameters and
' identity of cFB to the host.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "Variablen"

    ''' <summary>
    ''' Explicit values split the list into two runs: FB_No_condition to FB_Sekuendlich are 0 to 3
    ''' and the following members count on from 4 up to FB_Jahreswechsel at 14, then FB_Bildwechsel
    ''' restarts at 30 so FB_Startabgeschlossen is 31 and FB_LAST is 35; inserting a member shifts
    ''' every implicit value after it.
    ''' </summary>
    Private Enum Conditions 'Enumeration including Conditions wich can be used to start this FB
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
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
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    'Global fields and properties
    Private m_VDF As FB_Interfaces.Lannetec.IVDF 'Data Server
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Integer = 1000 'Timeout in ms

    'Do not change from here >>>>>>>>>>
    Private m_Modus As Integer = 0 'any operation mode you wish
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer 'Sprache in Index 0 = Deutsch 1 = Englisch
    Private m_Condition As Integer 'Condition for startin the FB
    Private m_FB_RunningTime As Long 'CT of the last Execute
    Private m_FB_NR As Integer 'Comes from VDFProject_GR
    Private p_ErrorString As String = "" 'Last Error String

    ''' <summary>
    ''' Fixed copies with 256 slots (0 to 255) of the parameter structures filled by FB_Init;
    ''' Execute uses slot 1 for the delay and slots 2 to 17 for the value pairs.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    'to here is Fix

    'Fields and properties for this FB
    Private m_Name As String = "CALLARO FB REAL to REAL" 'Name of this FB
    ''' <summary>
    ''' Seventeen parameters per side: the delay plus sixteen values. Field initializers run in
    ''' declaration order, so this must stay above the two length fields and the arrays sized from
    ''' it, or they would see 0.
    ''' </summary>
    Private m_Anzahl As Integer = 17
    Private m_IN_Parameter_Length As Integer = m_Anzahl
    Private m_Out_Parameter_Length As Integer = m_Anzahl

    ''' <summary>
    ''' Sized by m_Anzahl, so indexes 0 to 17 exist; Execute uses 1 to 16, one per pair, holding the
    ''' last value seen or written on each side. They start at 0, so a side that reads 0 on the
    ''' first cycle counts as unchanged.
    ''' </summary>
    Private m_In_Backup(m_Anzahl) As Double
    Private m_Out_Backup(m_Anzahl) As Double
    ''' <summary>
    ''' Per pair, the earliest time at which a new change on that side is taken again; set to a
    ''' future time whenever a copy is written.
    ''' </summary>
    Private m_In_ChangeTime(m_Anzahl) As DateTime
    Private m_Out_ChangeTime(m_Anzahl) As DateTime

    ''' <summary>
    ''' -1 means not yet resolved; FB_Execute fills both on its first call, and nothing here sets
    ''' them back to -1, so a later change of the delay parameter is not picked up.
    ''' </summary>
    Private m_In_Time_delay As Integer = -1
    Private m_Out_Time_delay As Integer = -1

#End Region

    'Constructor - Initialisation
    Public Sub New()

    End Sub

    Public Property FB_Paused As Integer Implements IFB.FB_Paused 'Dynamic and System
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

#Region "Public Method"

    ''' <summary>
    ''' Copies each host structure into the slot with the same index, so the host arrays must fit
    ''' the 256 slots. All change times are set to the current time, so the first change of any pair
    ''' is accepted as soon as Execute runs after init.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init  'Dynamic
        Dim i As Integer
        Dim index As Integer
        Dim TimeNow As DateTime


        For index = 0 To IN_P.Length - 1
            m_IN(index) = IN_P(index)
        Next

        For index = 0 To Out_P.Length - 1
            m_Out(index) = Out_P(index)
        Next

        TimeNow = GetNow()

        ' Starts at 1 because index 0 of the timing arrays is not used by Execute.
        For i = 1 To m_In_ChangeTime.Length - 1
            m_In_ChangeTime(i) = TimeNow
        Next

        For i = 1 To m_Out_ChangeTime.Length - 1
            m_Out_ChangeTime(i) = TimeNow
        Next

    End Sub
    ' IN_P = PV Struct for all IN parameters = input for FB

    ' Out_P = PV Structure for all OUT parameters = output for FB

    ' Bedingung = Condition for executing the FB

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Holds the text of the last exception caught by FB_Execute; a later successful run does not
    ''' clear it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText 'Implement this method according to the FB, allow VDF to use it
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property


    Public Function FB_Reset() As Integer Implements IFB.FB_Reset 'Dynamic

    End Function

    ''' <summary>
    ''' Returns the Integer default 0 since no value is assigned. Per pair an input change wins over
    ''' an output change: the output branch is only checked when the input equals its backup.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute 'Dynamic

        Try
            'not necessary for VDF new way
            If FB_Paused = -1 Then
                GoTo MyExit
            End If

            Dim index As Integer

            ' Resolution order for the delay: a non-empty constant is used, with "0" becoming 100
            ' ms; otherwise a linked value read with ReadInt when Anzahl is positive; otherwise
            ' 100 ms. A constant CInt cannot convert throws to the outer handler, the delay stays
            ' -1 and no pair is processed that cycle.
            If m_In_Time_delay = -1 Then  'Copy Coding into this IF to get the time_delay from index 1
                index = 1
                If Not m_IN(index).Konstante Is Nothing AndAlso m_IN(index).Konstante.Length > 0 Then
                    If m_IN(index).Konstante = "0" Then
                        m_In_Time_delay = 100
                    Else
                        m_In_Time_delay = CInt(m_IN(index).Konstante)
                    End If
                ElseIf m_IN(index).Anzahl > 0 Then
                    m_In_Time_delay = VDF.ReadInt(m_IN(index).GR, m_IN(index).PV)
                Else
                    m_In_Time_delay = 100
                End If
            End If

            ' The output delay only comes from a linked value at output slot 1; otherwise it
            ' reuses the input delay, so the input delay must be resolved first.
            If m_Out_Time_delay = -1 Then  'Copy Coding into this IF to get the time_delay from index 1
                index = 1

                If m_Out(index).Anzahl > 0 Then
                    m_Out_Time_delay = VDF.ReadInt(m_Out(index).GR, m_Out(index).PV)
                Else
                    m_Out_Time_delay = m_In_Time_delay
                End If
            End If

            ' i runs 1 to 16; pair i uses slot i+1 of both parameter arrays and index i of the
            ' backups and timers. Pairs whose two slots do not both have Anzahl 32 are skipped.
            For i As Integer = 1 To m_Anzahl - 1
                If m_IN(i + 1).Anzahl = 32 AndAlso m_Out(i + 1).Anzahl = 32 Then
                    Dim tempIn As Double
                    Dim tempOut As Double
                    Dim TimeNow As DateTime
                    tempIn = VDF.ReadReal(m_IN(i + 1).GR, m_IN(i + 1).PV)
                    tempOut = VDF.ReadReal(m_Out(i + 1).GR, m_Out(i + 1).PV)
                    TimeNow = GetNow()
                    ' Worked case from a fresh start with delay 100: input reads 5, output 0.
                    ' Backup 0 differs from 5 and the timer has passed, so both backups become 5
                    ' and, as the output still reads 0, the timer moves 100 ms ahead and 5 is
                    ' written to the output. Next cycle both sides read 5 and match their backups,
                    ' so nothing is written.
                    If Not m_In_Backup(i) = tempIn Then
                        ' Errors are dropped per pair, so one failing pair does not stop the
                        ' others. A failed copy resets the backups, so it is tried again.
                        Try
                            ' While the hold time runs nothing is recorded, so the change stays
                            ' pending and is tried again on a later cycle; the output branch is
                            ' not checked meanwhile.
                            If TimeNow > m_In_ChangeTime(i) Then
                                m_In_Backup(i) = tempIn
                                If Not m_Out_Backup(i) = tempIn Then      'VDF Wert hat sich nicht geändert ---> kopieren
                                    m_Out_Backup(i) = tempIn
                                    ' Skips the write when the output already holds the new input
                                    ' value, while the backups are still updated.
                                    If Not m_Out_Backup(i) = tempOut Then
                                        m_In_ChangeTime(i) = GetNow(m_In_Time_delay)
                                        VDF.WriteReal(m_Out(i + 1).GR, m_Out(i + 1).PV, tempIn, 0)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            m_In_Backup(i) = tempOut
                            m_Out_Backup(i) = tempOut
                        End Try
                    Else
                        ' Worked case: both backups are 5 and the output is set to 7. The input
                        ' still reads 5 and the output backup differs, so once the output timer
                        ' has passed both backups become 7, the timer moves ahead by the output
                        ' delay and 7 is written to the input; next cycle both sides read 7.
                        If Not m_Out_Backup(i) = tempOut Then      'wert hat sich nicht geändert ---> kopieren
                            Try
                                If TimeNow > m_Out_ChangeTime(i) Then
                                    m_Out_Backup(i) = tempOut
                                    If Not m_In_Backup(i) = tempOut Then      'VDF Wert hat sich nicht geändert ---> kopieren
                                        m_In_Backup(i) = tempOut
                                        ' m_In_Backup held tempIn until the line above, so this is
                                        ' true whenever the two sides differ.
                                        If Not m_In_Backup(i) = tempIn Then
                                            m_Out_ChangeTime(i) = GetNow(m_Out_Time_delay)
                                            VDF.WriteReal(m_IN(i + 1).GR, m_IN(i + 1).PV, tempOut, 0)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                m_In_Backup(i) = tempIn
                                m_Out_Backup(i) = tempIn
                            End Try
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures outside the per-pair handlers, such as a ReadReal or the delay lookup, end
            ' the cycle for all remaining pairs.
            p_ErrorString = ex.ToString
        End Try
MyExit:

    End Function
    ' Fehlerstring

    ' IN_P = PV Struct for all IN parameters

    ' Out_P = PV Structure for all OUT parameters

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute 'Dynamic, planned but not implemented yet


    End Function

    ''' <summary>
    ''' On WinCE, Date.Now is taken to have whole seconds and the fraction comes from Milliseconds;
    ''' the first call can block for up to about a second while InitMilliSeconds runs. On other
    ''' platforms Date.Now is returned unchanged.
    ''' </summary>
    Public Function GetNow() As Date 'Millisekunden in die alte Server Zeit einblenden
        'in Win32 Milliseconds shown, but in CE not
        If (Environment.OSVersion.Platform = PlatformID.WinCE = True) Then
            InitMilliSeconds()
            Dim ret As Date
            ret = Date.Now
            ret = ret.AddMilliseconds(Milliseconds()) 'Millisekunden dazuaddieren
            Return ret

        Else

            Return Date.Now

        End If

    End Function

    ''' <summary>
    ''' Same clock as GetNow() plus Diffzeit milliseconds; Execute uses it to set the time before
    ''' which a side's next change is ignored.
    ''' </summary>
    Public Function GetNow(ByVal Diffzeit As Integer) As Date 'Millisekunden in die alte Server Zeit einblenden
        'in Win32 Milliseconds shown, but in CE not
        If (Environment.OSVersion.Platform = PlatformID.WinCE = True) Then
            InitMilliSeconds()
            Dim ret As Date
            ret = Date.Now.AddMilliseconds(Milliseconds()) 'Millisekunden dazuaddieren
            ret = ret.AddMilliseconds(Diffzeit)
            Return ret

        Else
            Dim ret As Date
            ret = Date.Now()
            ret = ret.AddMilliseconds(Diffzeit)
            Return ret

        End If

    End Function

#Region "FB Interface İmplementations - May not changed"

    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2017 Example Automation GmbH. www.automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2017.03.28"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            FB_IsLicensed = 1 'Wird derzeit nicht genutzt.
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes from Asc and stores the square root in an Integer, which rounds it.
    ''' Example: "AB" gives 65 + 66 = 131, square root about 11.45, result "11". An empty string
    ''' gives an empty result.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        Dim c As Integer
        Dim tIndx As Integer

        If t.Length = 0 Then
            FB_CRC = ""
            Exit Function
        End If

        For tIndx = 0 To t.Length - 1
            c = c + Asc(t.Substring(tIndx, 1))
        Next

        c = Math.Sqrt(c)
        FB_CRC = c.ToString

    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ' Only for Execute ....

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Index 0, the delay, is INT; every other index, including ones past the parameter
            ' count, reports REAL.
            Select Case Index
                Case 0
                    Return "INT"
                Case Else
                    Return "REAL"

            End Select

        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Both branches return 1, so every input reports the same value.
            Select Case Index
                Case 0
                    Return 1
                Case Else
                    Return 1
            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the category name: the enum value of data_management, 2, selects
            ' the third entry of Categories. Index 0 is the delay, which Execute reads from
            ' m_IN(1), and "Value" plus k matches m_IN(k+1), the same offset of one. Example:
            ' index 3 gives "Value3".
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "delay"
                Case Else
                    Return "Value" & Index.ToString
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Member order must match the Categories array, since the enum value is used as an index into
    ''' it.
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
        controlling 'steuerung
        handling_input_ass 'Handling According to Input assignement
    End Enum

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    ''' <summary>
    ''' 17, the delay plus sixteen values, taken from m_Anzahl when the object is built.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ' Only for Execute ....

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case Else
                    Return "REAL"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Same numbering as the inputs: 0 is the delay and k gives "Value" plus k; there is no -1
    ''' category case here.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "delay"
                Case Else
                    Return "Value" & Index.ToString
            End Select

        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case Else
                    Return 1
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ' not relevant for VDF version <= 1.08
    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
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
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' 0 returns the German text; 1 and any other value return the English one.
            Select Case m_LanguageID
                Case 0
                    Return "REAL nach REAL"
                Case 1
                    Return "REAL to REAL"
                Case Else
                    Return "REAL to REAL"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 1, which converts to the Boolean True; the properties below that return 0 convert to
    ''' False.
    ''' </summary>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return 0
        End Get
    End Property

    ' Achtung: In VDF nur für Win32
    ' Meldet 0, wenn dieser FB kein GUI hat, oder nur im Fehlerfall etwas aufzeigt.
    Private m_MainForm As Object

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Execute reads and writes every value through this, so the host must set it before the first
    ''' Execute.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements IFB.VisamVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region
#End Region

#Region "Testcoding for use on CE"

    ''' <summary>
    ''' Tick remainder from 0 to 999 at which the clock's second last rolled over; measured once by
    ''' InitMilliSeconds.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    Private MilliSeconds_initialized As Boolean

    ''' <summary>
    ''' Runs only once. It busy-waits until the seconds of Now roll over, which takes up to about
    ''' one second. TickCount mod 1000 at that moment is taken as the offset of the second boundary.
    ''' A negative result is shifted by 1000 because TickCount turns negative after it wraps.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If MilliSeconds_initialized = True Then
            Exit Sub
        End If

        ' The flag is set before the wait, so later calls return at once, including on other
        ' platforms where no offset is measured and it stays 0.
        MilliSeconds_initialized = True


        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim s As Integer = 0
            Dim s2 As Integer = 0
            s = Now.Second
            s2 = s
            Do
                s2 = Now.Second
            Loop While s2 = s
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Milliseconds since the last second boundary, measured with TickCount: the tick remainder,
    ''' made non-negative, minus the offset, wrapping past 1000. Example with offset 300: remainder
    ''' 450 gives 150, remainder 250 gives 1000 + 250 - 300 = 950.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim miliS As Integer
        miliS = Environment.TickCount Mod 1000

        If (miliS < 0) Then
            miliS = miliS + 1000
        End If

        If (miliS >= MilliSeconds_offset) Then
            Milliseconds = miliS - MilliSeconds_offset
        Else
            Milliseconds = 1000 + miliS - MilliSeconds_offset
        End If

        ' The clamp keeps the result in 0 to 999 before GetNow adds it to Date.Now.
        If (Milliseconds < 0) Then
            Milliseconds = 0
        End If
        If (Milliseconds > 999) Then
            Milliseconds = 999
        End If
    End Function
#End Region
End Class
