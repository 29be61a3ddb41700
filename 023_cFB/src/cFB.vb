Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0

    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer 'Language of FB
    Private m_Condition As Integer  'Status for running this FB
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    Private p_ErrorString As String = "" 'Error Message

    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct 'Array of Input Parameters
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct 'Array of output parameters
    Private m_Name As String = "CALLARO FB Integer to Integer" 'Name of FB
    ''' <summary>
    ''' One delay entry plus sixteen value pairs. The backup and change-time arrays get 18 elements,
    ''' and Execute uses indices 1 to 16.
    ''' </summary>
    Private m_Anzahl As Integer = 17
    Private m_IN_Parameter_Length As Integer = m_Anzahl 'Length of input parameter
    Private m_Out_Parameter_Length As Integer = m_Anzahl 'Length of output parameter
    Private m_In_Backup(m_Anzahl) As Integer
    Private m_Out_Backup(m_Anzahl) As Integer
    Private m_In_ChangeTime(m_Anzahl) As System.DateTime
    Private m_Out_ChangeTime(m_Anzahl) As System.DateTime
    Dim m_In_Time_delay As Integer = -1
    Dim m_Out_Time_delay As Integer = -1

    Public Sub New()


    End Sub

#Region "IVFB"


    Private Enum Conditions
        FB_No_condition = &H0 ' Every PLC-cycle
        FB_Zyklisch = &H1 ' input parameter VisamCycle
        FB_VDF_BEDINGUNG = &H2 ' input parameter VDF_BEDINGUNG
        FB_Sekuendlich = &H3
        FB_Sekuendlich_10 = &H4
        FB_Minütlich = &H5
        FB_Minütlich_5 = &H6
        FB_Minütlich_10 = &H7
        FB_Minütlich_15 = &H8
        FB_Stündlich = &H9
        FB_Tageswechsel = &HA
        FB_TagesAbschluss = &HB
        FB_Wochenwechsel = &HC
        FB_Monatswechsel = &HD
        FB_Jahreswechsel = &HE
        FB_Bildwechsel = &H1E
        FB_Startabgeschlossen = &H1F
        FB_Beenden = &H20
        FB_FehlerCALROZO = &H21
        FB_Feldeingabe = &H22
        FB_LayerÄnderung = &H23
        FB_LAST = &H24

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
    ''' The order must match CategorieType, because IN_Parameter_Description indexes this array with
    ''' an enum value.
    ''' </summary>
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Private m_MainForm As Object


    ''' <summary>
    ''' Set value for FB is paused or unpaused
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused

        Get

        End Get
        Set(ByVal value As Integer)

        End Set

    End Property
    ''' <summary>
    ''' Returns value of attribute FB_Threaded (not threaded)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get

            Return 0

        End Get
    End Property

    ''' <summary>
    ''' Initialize module
    ''' </summary>
    ''' <remarks>
    ''' Synchron given
    ''' Constants given as input must be checked and stored for later usage
    ''' Outputs must be filled with constants to assure corret type
    ''' </remarks>

    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        Dim i As Integer, k As Object
        ' Descriptors are copied by position. m_IN and m_Out hold 256 entries each.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        ' Change times start at the current time, so the first Execute can act once the clock
        ' moves past it. Backups start at 0, so any nonzero value counts as a change, and the
        ' input side is checked first. Index 0 of these arrays is not used.
        Dim Zeit As System.DateTime = GetNow()
        For k = 1 To m_In_ChangeTime.Length - 1
            m_In_ChangeTime(k) = Zeit
        Next
        For k = 1 To m_Out_ChangeTime.Length - 1
            m_Out_ChangeTime(k) = Zeit
        Next
    End Sub
    ''' <summary>
    ''' Closing instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub
    ''' <summary>
    ''' Error String
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText

        Get
            Return p_ErrorString
        End Get

        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    ''' <summary>
    ''' Reset module
    ''' </summary>
    ''' <remarks>
    ''' Asynchronal call
    ''' </remarks>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Synchronal execution
    ''' </summary>
    ''' <remarks>
    ''' Program is running Synchronous to PLC
    ''' Asynchron call of FB_Reset after program start
    ''' </remarks>
    ''' 

    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try

            If FB_Paused() = -1 Then Exit Try

            ' The delay is resolved once per instance, while it is still -1, so later changes of
            ' the delay process value are not picked up. A constant of "0" becomes 100 ms, and an
            ' unbound delay also gives 100 ms. A process value of 0 is used as read, which means
            ' no hold. A constant that does not convert to Integer throws, is caught below, and
            ' leaves the delay at -1, so the next cycle tries again.
            If m_In_Time_delay = -1 Then

                Dim k As Object = 1
                If Not m_IN(k).Konstante Is Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                    If m_IN(k).Konstante = "0" Then
                        m_In_Time_delay = 100
                    Else
                        m_In_Time_delay = m_IN(k).Konstante
                    End If
                ElseIf m_IN(k).Anzahl > 0 Then
                    m_In_Time_delay = VDF.ReadInt(m_IN(k).GR, m_IN(k).PV)
                Else : m_In_Time_delay = 100
                End If
            End If

            ' Without a bound output delay, both directions use the input delay.
            If m_Out_Time_delay = -1 Then

                Dim k As Object = 1
                If m_Out(k).Anzahl > 0 Then
                    m_Out_Time_delay = VDF.ReadInt(m_Out(k).GR, m_Out(k).PV)
                Else : m_Out_Time_delay = m_In_Time_delay
                End If

            End If

            ' k runs from 1 to 16. Backups and change times use index k, and the parameter arrays
            ' use k+1.
            For k As Object = 1 To m_Anzahl - 1


                ' Element 1 carries the delay, so pair k uses element k+1 on both sides. A pair is
                ' skipped unless both sides have a width of at least 16. Width 16 reads and writes
                ' INT, and width 32 reads and writes DINT.
                If m_IN(k + 1).Anzahl >= 16 AndAlso m_Out(k + 1).Anzahl >= 16 Then

                    Dim W As Integer, W2 As Integer
                    If m_IN(k + 1).Anzahl = 16 Then W = VDF.ReadInt(m_IN(k + 1).GR, m_IN(k + 1).PV)
                    If m_IN(k + 1).Anzahl = 32 Then W = VDF.ReadDint(m_IN(k + 1).GR, m_IN(k + 1).PV)

                    If m_Out(k + 1).Anzahl = 16 Then W2 = VDF.ReadInt(m_Out(k + 1).GR, m_Out(k + 1).PV)
                    If m_Out(k + 1).Anzahl = 32 Then W2 = VDF.ReadDint(m_Out(k + 1).GR, m_Out(k + 1).PV)

                    Dim Zeit As System.DateTime = GetNow()

                    ' The output side is only examined in the Else branch, so input changes take
                    ' priority. If both sides changed in the same cycle, the input value is copied
                    ' and the output change is lost once its backup is overwritten. While an input
                    ' change waits for its hold time, output changes of this pair are not examined
                    ' either. Example with delay 100: input 5, output 7, both backups 0. Both
                    ' backups become 5, 5 is written to the output, and further input-to-output
                    ' copies of this pair wait 100 ms.
                    If m_In_Backup(k) <> W Then

                        If Zeit > m_In_ChangeTime(k) Then
                            m_In_Backup(k) = W
                            ' If the out backup already equals the new input value, only the in
                            ' backup is updated and nothing is written.
                            If m_Out_Backup(k) <> W Then
                                m_Out_Backup(k) = W
                                ' The out backup already holds W here, so the value written below
                                ' is not taken as an output change on the next cycle. Nothing is
                                ' written when the output already has the value.
                                If m_Out_Backup(k) <> W2 Then

                                    ' The hold is set only on this path, and only for the input
                                    ' side. Further input changes of this pair wait until Zeit is
                                    ' past this time. The output-side hold stays as it was.
                                    m_In_ChangeTime(k) = GetNow(m_In_Time_delay)

                                    If m_Out(k + 1).Anzahl = 16 Then VDF.WriteInt(m_Out(k + 1).GR, m_Out(k + 1).PV, W, 0)
                                    If m_Out(k + 1).Anzahl = 32 Then VDF.WriteDint(m_Out(k + 1).GR, m_Out(k + 1).PV, W, 0)

                                End If
                            End If
                        End If
                    Else
                        ' Mirror of the input branch. An output change is taken over only after
                        ' the output-side hold has expired. Both backups then hold W2, so the
                        ' value written back to the input is not seen as a new input change.
                        If m_Out_Backup(k) <> W2 Then
                            If Zeit > m_Out_ChangeTime(k) Then
                                m_Out_Backup(k) = W2
                                If m_In_Backup(k) <> W2 Then
                                    m_In_Backup(k) = W2
                                    If m_In_Backup(k) <> W Then

                                        ' Only output-to-input copies are held back by this. The
                                        ' input-side hold stays as it was.
                                        m_Out_ChangeTime(k) = GetNow(m_Out_Time_delay)

                                        If m_IN(k + 1).Anzahl = 16 Then VDF.WriteInt(m_IN(k + 1).GR, m_IN(k + 1).PV, W2, 0)
                                        If m_IN(k + 1).Anzahl = 32 Then VDF.WriteDint(m_IN(k + 1).GR, m_IN(k + 1).PV, W2, 0)

                                    End If
                                End If
                            End If
                        End If
                    End If

                End If

            Next

        Catch ex As Exception
            ' An exception ends the loop for this cycle, so pairs after the failing one wait for
            ' the next call. The function returns 0 in every case.
            p_ErrorString = ex.ToString
            DEBUG.DPrint(p_ErrorString)
        End Try

    End Function

    ''' <summary>
    ''' Synchronal execution
    ''' </summary>
    ''' <remarks>
    ''' Program is running synchronously to PLC
    ''' Asynchronous call of FB_Reset after program start
    ''' </remarks>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Private Event_started As Boolean
    Dim MilliSeconds_offset As Integer

    Private Sub InitMilliSeconds()

        ' Runs once per instance. On WinCE it busy-waits until the seconds value of Now changes,
        ' which can block the caller for up to one second. It then records the TickCount position
        ' of that second boundary.
        If Event_started Then Exit Sub
        Event_started = True
        'CE only: 
        'Check now seconds with first event triggering.

        If Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            Dim last_Seconds As Integer = 0
            Dim Seconds As Integer = 0
            last_Seconds = Now().Second
            Seconds = last_Seconds
            Do While Seconds = last_Seconds
                Seconds = Now().Second
            Loop
            'Seconds has now been changed.
            'get tickcounting. With this implementation, every started event 
            'generates a tickcount offset for seconds.
            'New Now-function alway calculate the difference in ticks and inserts 
            'the difference to the actual seconds. So only a vey small drift for
            'miliseconds accumulates with time. 
            MilliSeconds_offset = System.Environment.TickCount() Mod 1000
            ' After TickCount wraps it is negative, and Mod keeps the sign. 1000 is added
            ' so the offset stays in 0 to 999.
            If MilliSeconds_offset < 0 Then

                MilliSeconds_offset += 1000

            End If

        End If
    End Sub

    Private Function Milliseconds() As Integer
        Dim Offset As Integer
        Dim t As Integer = System.Environment.TickCount() Mod 1000
        If t < 0 Then

            t += 1000

        End If
        ' This gives the milliseconds since the recorded second boundary. Example with offset 300:
        ' t = 450 gives 150, and t = 100 gives 1000 + 100 - 300 = 800. When t equals the offset
        ' the result is 0, and the clamp to 999 keeps the added part below the next
        ' second.
        If t >= MilliSeconds_offset Then
            Offset = t - MilliSeconds_offset
        Else
            Offset = 1000 + t - MilliSeconds_offset

        End If
        If Offset < 0 Then Offset = 0
        If Offset > 999 Then Offset = 999
        Return Offset

    End Function

    ''' <summary>
    ''' On WinCE, milliseconds derived from TickCount are added to DateTime.Now. Elsewhere
    ''' DateTime.Now is returned as is.
    ''' </summary>
    Public Function GetNow() As System.DateTime

        If Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            InitMilliSeconds()
            Dim Zeit As DateTime = DateTime.Now
            Zeit = Zeit.AddMilliseconds(Milliseconds)
            Return Zeit
        Else
            Return DateTime.Now
        End If
    End Function

    ''' <summary>
    ''' Returns the time until which a side is held, which is now plus Diffzeit milliseconds.
    ''' Execute compares against it with a strict greater-than.
    ''' </summary>
    Public Function GetNow(ByVal Diffzeit As Integer) As System.DateTime

        If Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            InitMilliSeconds()
            Dim Zeit As DateTime = DateTime.Now
            Zeit = Zeit.AddMilliseconds(Milliseconds)
            Zeit = Zeit.AddMilliseconds(Diffzeit)
            Return Zeit
        Else
            Dim Zeit As DateTime = DateTime.Now
            Zeit = Zeit.AddMilliseconds(Diffzeit)
            Return Zeit
        End If

    End Function

    ''' <summary>
    ''' Version info
    ''' </summary>
    ''' <remarks>
    ''' "First test version"    -
    ''' </remarks>
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor

        Get
            Return "Example Vendor"
        End Get
    End Property

    ''' <summary>
    ''' Version info
    ''' </summary>
    ''' <remarks>
    ''' "First test version"
    ''' </remarks>
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright

        Get
            Return "(c) 2017 Example GmbH. www.vendor.example"
        End Get
    End Property
    ''' <summary>
    ''' Version info
    ''' </summary>
    ''' <remarks>
    ''' "First test version"
    ''' </remarks>
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version

        Get
            Return "1.0.0.2"
        End Get

    End Property
    ''' <summary>
    ''' Version info
    ''' </summary>
    ''' <remarks>
    ''' "First test version"
    ''' </remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated

        Get
            Return "2017.03.28"
        End Get

    End Property
    ''' <summary>
    ''' return if instance is licensed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get

            Return 1

        End Get
    End Property
    ''' <summary>
    ''' CRC Checksume zur Mobilen Programmierung
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns>Checksumme text</returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim CheckSum As Integer
        Dim n As Integer
        For n = 0 To t.Length - 1
            CheckSum += Microsoft.VisualBasic.Asc(t.Substring(n, 1))
        Next
        ' Example: "AB" gives 65 + 66 = 131, whose square root 11.45 is rounded by CInt to 11 and
        ' returned as "11". An empty string returns an empty string before any summing.
        CheckSum = CInt(Math.Sqrt(CheckSum))
        Return CheckSum.ToString
    End Function
    ''' <summary>
    ''' Laufzeit in Millisekunden zwischen 2 Durchläufen von Prozessbild Queue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Muss vom FB ausgefüllt werden, wenn er die Zykluszeit der Tas
    ''' Kontrolle und des Prozessbildes messen will</remarks>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime

        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Define length of input parameter
    ''' Prozessbild-Queue
    ''' </summary>
    ''' <remarks></remarks> 
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type

        Get

            Return "INT"

        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional

        Get

            Return 1

        End Get

    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description

        Get

            Select Case Index

                ' Index -1 returns the category, index 0 the delay, and any other index a value
                ' name.
                Case -1

                    Return Categories(CategorieType.data_management)


                Case 0

                    Return "delay"


                Case Else

                    Return "Value" + Index.ToString

            End Select

        End Get

    End Property
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length

        Get

            Return m_IN_Parameter_Length

        End Get

    End Property

    ''' <summary>
    ''' Prozessbild-Queue Out_Parameter_Length, Out_Parameter_Description, 
    ''' Out_Parameter_Optional, Out_Parameter_Type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type

        Get

            Return "INT"

        End Get

    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description

        Get

            Select Case Index

                Case 0


                    Return "delay"

                Case Else

                    Return "Value" + Index.ToString

            End Select

        End Get

    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional

        Get

            Return 1

        End Get

    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get

            Return m_Out_Parameter_Length

        End Get

    End Property

    ''' <summary>
    ''' Define Condiiton of FB
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition

        Get

            Return m_Condition

        End Get


        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set

    End Property
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust

        Get

            Return -1

        End Get

    End Property
    ''' <summary>
    ''' Language of FB
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID

        Get

            Return m_LanguageID

        End Get

        Set(ByVal Value As Integer)

            m_LanguageID = Value

        End Set

    End Property


    ''' <summary>
    ''' Multi language support
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description

        Get

            Select Case m_LanguageID

                Case 0

                    Return "Integer nach Integer"

                Case 1

                    Return "Integer to Integer"

                Case Else

                    Return "Integer to Integer"

            End Select

        End Get

    End Property


    ''' <summary>
    ''' Name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name

        Get

            Return m_Name

        End Get

        Set(ByVal Value As String)

            m_Name = Value

        End Set

    End Property
    ''' <summary>
    ''' Internal number of CALROZO-Function
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR

        Get

            Return m_FB_NR

        End Get

        Set(ByVal Value As Integer)

            m_FB_NR = Value

        End Set

    End Property

    ''' <summary>
    ''' Timeout
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout

        Get

            Return m_Timeout

        End Get

        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set

    End Property
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE

        Get

            Return True

        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32

        Get

            Return True

        End Get

    End Property
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded

        Get

            Return False

        End Get

    End Property
    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI

        Get

            Return False 'No Dialog for parametrization

        End Get

    End Property

    ''' <summary>
    ''' Speicherung the MainForm - Referenz, wenn vorhanden 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' include reference to VDF-Control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get

            Return m_VDF

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)

            m_VDF = Value

        End Set
    End Property

    ''' <summary>
    ''' Include reference to CALROZO-Control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO

        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Include reference to DEBUG-Control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG

        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set

    End Property

    ''' <summary>
    ''' Include reference to VISAMVB-Control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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
