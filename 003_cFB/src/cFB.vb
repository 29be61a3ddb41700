' Computes OEE figures for an IFB function block. FB_Init first copies the input and output
' descriptors into the class, and the VDF property must be assigned. The parameterless FB_Execute
' then reads five times and counts, each from a constant or from a VDF variable. It writes back
' availability, performance, quality, their product, each factor's share of the total loss, and an
' error bit. Ratios are written as 16-bit integers scaled by 10000. The indexed properties
' describe the parameters from index 0, while FB_Execute reads descriptor slots from 1, so
' description index n belongs to slot n+1.
Imports FB_Interfaces.Lannetec
Imports System.ComponentModel
Imports System.Threading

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
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Both arrays hold 256 slots (0 to 255). FB_Execute reads input slots 1 to 5 and output slots
    ''' 1 to 8, so slot 0 is never read here.
    ''' </summary>
    Private m_IN() As IFB.PV_Struct = New IFB.PV_Struct(255) {}
    Private m_Out() As IFB.PV_Struct = New IFB.PV_Struct(255) {}

#Region "Klassen Variablen des FB"
    Private m_Name As String = "CALLARO FB OEE_1"
    ''' <summary>
    ''' These two counts are reported through IN_Parameter_Length and Out_Parameter_Length. They
    ''' match the five inputs and eight outputs that FB_Execute handles.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 8
    ''' <summary>
    ''' The order of this array matches CategorieType, so an enum value indexes its own name. For
    ''' example, management_ratios = 6 picks "management_ratios" here.
    ''' </summary>
    Private Categories As String() = New String() {"none", "logic",
                                                   "data_management", "math_functions", "converter", "impulse_signal_gen",
                                                   "management_ratios", "timer", "control", "handling_input_ass"}

    Private Enum CategorieType As Integer
        none = 0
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
        ''' The members before this one count from 0, so FB_Jahreswechsel is 14. Because this member
        ''' is set to 30, the ones after it continue at 31, 32 and so on up to FB_LAST = 36.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

#End Region

    Private m_MainForm As Object

    Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Assigns the caller's descriptors slot by slot into the fixed arrays, and it must run before
    ''' FB_Execute. An array with more than 256 entries raises IndexOutOfRangeException. Bedingung
    ''' is not used by this method.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, Bedingung As Integer) Implements IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
        Get
            Return p_ErrorString
        End Get
    End Property

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Reads the inputs, computes each ratio only when its output is wired, and writes the results
    ''' through VDF. Any exception ends the run, and outputs not yet written keep their old values.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Function
            Dim i As Short
            Dim Werte(0 To 5) As Double
            Dim o As Short

            'Loading VDF_Var
            Dim GR As Integer
            Dim INPV As Integer
            Dim OUTPV As Integer


            Dim AV As Double
            Dim PE As Double
            Dim QU As Double
            Dim AvP As Double
            Dim PeP As Double
            Dim QuP As Double
            Dim OEE As Double


            Dim AVT As Integer 'Total Opt.Time of production 
            Dim LOAD As Integer 'Loading time
            Dim PRODTime As Integer 'Total loading time calculate: LOAD-LossesProduktion

            Dim ILog As Integer  'Input Signal
            Dim THEOR As Integer 'Output_theor 
            Dim ACT As Integer  'Output_actually
            Dim GOOD As Integer  'Good-Output
            Dim QUALINK As Short
            'Selecting Inputvariables
            Dim Parameter As Short
            Dim Error_Variable As Boolean = False

            ' A non-empty Konstante takes precedence over the VDF variable. With no constant and
            ' an Anzahl of 15 or less, the local keeps its default of 0.
            Parameter = 1                   'Reading VDF Parameter 1 :: AVT (Opt. Time of production)
            If (m_IN(Parameter).Konstante IsNot Nothing AndAlso m_IN(Parameter).Konstante.Length > 0) Then AVT = CType(m_IN(Parameter).Konstante, Integer) Else If m_IN(Parameter).Anzahl > 15 Then AVT = VDF.ReadInt(m_IN(Parameter).GR, m_IN(Parameter).PV)

            ' LOAD is read the same way as AVT. Only ReadInt is tried, matching the "INT" that
            ' IN_Parameter_Type reports for index 1.
            Parameter = 2                   'Reading VDF Parameter 2 :: LOAD (loading time)
            If (m_IN(Parameter).Konstante IsNot Nothing AndAlso m_IN(Parameter).Konstante.Length > 0) Then LOAD = CType(m_IN(Parameter).Konstante, Integer) Else If m_IN(Parameter).Anzahl > 15 Then LOAD = VDF.ReadInt(m_IN(Parameter).GR, m_IN(Parameter).PV)

            Parameter = 3                   'Reading VDF Parameter 3 :: THEOR (theor. Output)
            ' Anzahl is tested against 31 before 15. For example, 32 selects ReadDint, 16 selects
            ' ReadInt, and 15 leaves THEOR at 0.
            If (m_IN(Parameter).Konstante IsNot Nothing AndAlso m_IN(Parameter).Konstante.Length > 0) Then THEOR = CType(m_IN(Parameter).Konstante, Integer) Else If m_IN(Parameter).Anzahl > 31 Then THEOR = VDF.ReadDint(m_IN(Parameter).GR, m_IN(Parameter).PV) Else If m_IN(Parameter).Anzahl > 15 Then THEOR = VDF.ReadInt(m_IN(Parameter).GR, m_IN(Parameter).PV)

            Parameter = 4                   'Reading VDF Parameter 4 :: ACT (real actual Output)
            If (m_IN(Parameter).Konstante IsNot Nothing AndAlso m_IN(Parameter).Konstante.Length > 0) Then ACT = CType(m_IN(Parameter).Konstante, Integer) Else If m_IN(Parameter).Anzahl > 31 Then ACT = VDF.ReadDint(m_IN(Parameter).GR, m_IN(Parameter).PV) Else If m_IN(Parameter).Anzahl > 15 Then ACT = VDF.ReadInt(m_IN(Parameter).GR, m_IN(Parameter).PV)

            Parameter = 5                   'Reading VDF Parameter 5 :: Good (Good Output)
            If (m_IN(Parameter).Konstante IsNot Nothing AndAlso m_IN(Parameter).Konstante.Length > 0) Then GOOD = CType(m_IN(Parameter).Konstante, Integer) Else If m_IN(Parameter).Anzahl > 31 Then GOOD = VDF.ReadDint(m_IN(Parameter).GR, m_IN(Parameter).PV) Else If m_IN(Parameter).Anzahl > 15 Then GOOD = VDF.ReadInt(m_IN(Parameter).GR, m_IN(Parameter).PV)


            'Producing Output Variables
            'Availability
            i = 1
            ' AV is computed only inside this block. If output 1 is not wired, AV stays 0, and OEE
            ' and all loss shares come out 0 too.
            If m_Out(i).Anzahl > 15 Then
                'if it is Zero ->Error and Set Error_variable to true 
                If AVT > 0 Then
                    ' In VB, / divides as Double, so integer inputs are not truncated. For
                    ' example, LOAD 450 and AVT 480 give 0.9375.
                    AV = LOAD / AVT
                    ' The ratio is scaled by 10000 and rounded by CShort, so 0.9375 is written as
                    ' 9375. A ratio above 3.2767 overflows Short and throws, which jumps to the
                    ' Catch.
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(AV * 10000), 0)
                Else
                    ' A non-positive AVT marks the run as an error. This suppresses the loss
                    ' outputs and later sets the error bit, while the output itself is written as
                    ' 0.
                    Error_Variable = True
                    AV = 0
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, 0, 0)
                End If

            End If
            'Performance
            i = 2
            If m_Out(i).Anzahl > 15 Then
                'if it is Zero ->Error and Set Error_variable to true 
                If THEOR > 0 Then
                    ' PE is computed like AV, for example ACT 800 and THEOR 1000 give 0.8, written
                    ' as 8000. It also depends on output 2 being wired.
                    PE = ACT / THEOR
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(PE * 10000), 0)
                Else
                    Error_Variable = True
                    PE = 0
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, 0, 0)

                End If

            End If
            'Quality
            i = 3
            If m_Out(i).Anzahl > 15 Then
                ' A zero ACT writes a quality of 0 without flagging an error. The later check GOOD
                ' > ACT can still set the error bit if GOOD is positive.
                If ACT > 0 Then
                    QU = GOOD / ACT
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(QU * 10000), 0)
                Else
                    QU = 0
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, 0, 0)

                End If

            End If
            'OEE

            i = 4
            If m_Out(i).Anzahl > 15 Then
                ' OEE is the product of the three ratios. For example, 0.9 × 0.8 × 1.0 = 0.72,
                ' which is written as 7200.
                OEE = AV * PE * QU
                VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(OEE * 10000), 0)
            End If

            'Calculation of Percentage Losses and Error_Variable true ->break
            If Error_Variable = False Then

                ' This block runs only when AVT and THEOR were both positive. It splits the total
                ' loss 1 - OEE among the three factors in proportion to each factor's shortfall
                ' from 1.
                Dim Loss_total As Double
                Dim Sumrest As Double
                Dim LossAv As Double
                Dim LossPe As Double
                Dim LossQu As Double
                Loss_total = 1 - OEE 'total losses cause of availability, performance and quality
                'Calculate The Percentage Losses

                If ((1 - AV) + (1 - PE) + (1 - QU)) <> 0 Then
                    ' Sumrest is the reciprocal of the summed shortfalls. With AV 0.9, PE 0.8 and
                    ' QU 1.0, the shortfalls are 0.1, 0.2 and 0, so Sumrest is 1/0.3 ≈ 3.333. When
                    ' all three ratios are exactly 1, Sumrest is 0 and every share is 0.
                    Sumrest = 1 / ((1 - AV) + (1 - PE) + (1 - QU))
                Else
                    Sumrest = 0
                End If

                i = 5
                If m_Out(i).Anzahl > 15 Then
                    ' Continuing the example, 0.28 × 0.1 × 3.333 ≈ 0.0933 is written as 933. The
                    ' performance share is 1867 and the quality share 0, so the three shares add
                    ' up to Loss_total.
                    LossAv = Loss_total * (1 - AV) * Sumrest  'Part of Avalibility Losses
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(LossAv * 10000), 0)
                End If

                i = 6
                If m_Out(i).Anzahl > 15 Then
                    LossPe = Loss_total * (1 - PE) * Sumrest  'Part of Performance Losses
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(LossPe * 10000), 0)
                End If

                i = 7
                If m_Out(i).Anzahl > 15 Then
                    LossQu = Loss_total * (1 - QU) * Sumrest 'Part of Quality Losses
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, CShort(LossQu * 10000), 0)
                End If
            Else
                'nothing to do
            End If


            'Producing Error Variable
            i = 8

            ' The error output is handled only when its Anzahl is exactly 1, matching the "BIT"
            ' type that Out_Parameter_Type reports for index 7.
            If m_Out(i).Anzahl = 1 Then
                ' Besides a zero denominator, the bit is also raised when the counts are out of
                ' order. For example, GOOD 900 with ACT 800 sets it.
                If GOOD > ACT Or ACT > THEOR Then Error_Variable = True
                If Error_Variable = True Then
                    VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, CInt(m_Out(i).Offset), 1, 1, 0)
                    ' This only clears the local flag. Each call starts again from False at its
                    ' declaration.
                    Error_Variable = False
                Else
                    VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, CInt(m_Out(i).Offset), 1, 0, 0)
                End If
            End If

        Catch ex As Exception
            ' The full exception text becomes available through FB_ErrorText. Nothing in
            ' FB_Execute clears it on a later successful run.
            p_ErrorString = ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' This overload with explicit parameter arrays returns the default 0 and does no work.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH, www.sampleautomation.example"
        End Get
    End Property

    ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property

    ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property


    ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of t and returns the rounded square root as text. An empty string
    ''' returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        If t.Length = 0 Then Return ""

        Dim i As Integer
        Dim j As Integer
        For i = 0 To t.Length - 1
            j += Asc(t.Substring(i, 1))
        Next

        ' For example, "AB" gives 65 + 66 = 131. The square root is about 11.45, so CInt gives 11
        ' and the method returns "11".
        j = CInt(Math.Sqrt(j))
        Return j.ToString()

    End Function

    ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Indices 2 to 4 (THEOR, ACT, GOOD) are declared DINT, which is why only those inputs
            ' try ReadDint in FB_Execute.
            Select Case Index
                Case 0 To 1
                    Return "INT"
                Case 2 To 4
                    Return "DINT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Every declared input index, 0 to 4, reports 2, and any other index reports 0.
            Select Case Index
                Case 0 To 4
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 does not name a parameter. It returns the block's category name taken
                ' from Categories.
                Case -1
                    Return Categories(CategorieType.management_ratios)
                Case 0
                    Return "Total Opt. time"
                Case 1
                    Return "Loading time"
                Case 2
                    Return "Theor. output"
                Case 3
                    Return "Actual output"
                Case 4
                    Return "Good output"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Index 7 is the error output, which FB_Execute writes with WriteBitB. Indices 0 to 6
            ' are the scaled INT ratios.
            Select Case Index
                Case 0 To 6
                    Return "INT"
                Case 7
                    Return "BIT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            ' Index n here labels output slot n+1 in FB_Execute, so "Availability" describes
            ' m_Out(1) and "Error" describes m_Out(8).
            Select Case Index
                Case 0
                    Return "Availability"
                Case 1
                    Return "Performance"
                Case 2
                    Return "Quality"
                Case 3
                    Return "OEE"
                Case 4
                    Return "Loss avail."
                Case 5
                    Return "Loss perf."
                Case 6
                    Return "Loss qual."
                Case 7
                    Return "Error"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 7
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length

        End Get
    End Property

    Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' LanguageID 0 selects the German text. Both 1 and any other value return the English
            ' text.
            Select Case m_LanguageID
                Case 0
                    Return "OEE Kennzahl Basis"
                Case 1
                    Return "OEE figures basic"
                Case Else
                    Return "OEE figures basic"
            End Select
        End Get
    End Property

    Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute performs every read and write through this object, so it must be assigned before
    ''' the first call. If it is Nothing, the resulting exception is caught and stored as error
    ''' text.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
        Get
            Return m_VDF
        End Get
    End Property

    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
        Get
            Return m_CALROZO
        End Get
    End Property

    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
        Get
            Return m_DEBUG
        End Get
    End Property

    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
        Get
            Return m_VISAMVB
        End Get
    End Property

End Class
