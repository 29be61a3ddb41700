' Implements a host-loaded function block that watches a 32-bit integer process value and sets one
' of two output bits depending on whether the value changed since the last check. The host must
' assign VDF before calling FB_Init, because FB_Init immediately reads a baseline through it.
' FB_Init copies the input and output descriptors into fixed arrays and stores that baseline in
' iWertMerker. Each FB_Execute then reads the value again, compares it with iWertMerker and writes
' a bit through the same VDF interface. The remaining properties only report fixed metadata and
' parameter layouts to the host.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB


    ''' <summary>
    ''' Interface used for every process-value read and write; it stays Nothing until the VDF
    ''' property is set.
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
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Both arrays hold 256 slots (indices 0 to 255), so FB_Init throws IndexOutOfRangeException if
    ''' given more than 256 descriptors.
    ''' </summary>
    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB PV-CheckkModify DINT"
    ''' <summary>
    ''' Parameter counts reported through IN_Parameter_Length and Out_Parameter_Length.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 1
    Private m_Out_Parameter_Length As Integer = 2
    Public Sub New()
        ' The array order must match CategorieType, because IN_Parameter_Description indexes it by
        ' enum value; for example, data_management = 2 selects "data_management".
        Categories = New String(9) {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    End Sub


    ''' <summary>
    ''' Values run from 0 to 9 and serve directly as indices into Categories.
    ''' </summary>
    Private Enum CategorieType As Integer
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
    ''' Implicit numbering runs 0 to 14 up to FB_Jahreswechsel. FB_Bildwechsel restarts at 30, so
    ''' the members after it are 31 to 35, with FB_LAST = 35.
    ''' </summary>
    Private Enum Conditions As Integer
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
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST

    End Enum

    ''' <summary>
    ''' The getter has no Return, so it yields Integer's default of 0, and the setter does not store
    ''' its value.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor into the fixed arrays by index, then reads the current value of input
    ''' slot 1 as the comparison baseline. This means the first FB_Execute reports a change only if
    ''' the value moved after initialisation.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer

        For i = 0 To IN_P.Length - 1

            m_IN(i) = IN_P(i)

        Next

        For i = 0 To Out_P.Length - 1

            m_Out(i) = Out_P(i)

        Next

        iWertMerker = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Has an empty body, so it returns 0 and leaves iWertMerker untouched.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
    ''' <summary>
    ''' Last value seen, shared by FB_Init, which sets the baseline, and FB_Execute, which updates
    ''' it on each detected change.
    ''' </summary>
    Dim iWertMerker As Integer
    ''' <summary>
    ''' Example: with a baseline of 5, a read of 7 writes the bit of output slot 1 and stores 7. A
    ''' following read of 7 then writes the bit of output slot 2. The function has no Return, so it
    ''' yields 0 on every path.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try

            If FB_Paused = -1 Then
                Exit Function
            End If

            ' When Anzahl of input slot 1 is 31 or less, nothing is read or written and the
            ' baseline stays unchanged.
            If m_IN(1).Anzahl > 31 Then
                Dim Wert As Integer = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)
                If Wert <> iWertMerker Then
                    ' An output bit is written only when that slot's Anzahl is exactly 1;
                    ' otherwise the change is still recorded in iWertMerker below.
                    If m_Out(1).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If
                    ' Updating only on a change means each new value triggers output slot 1 once,
                    ' and repeat reads of it go to slot 2.
                    iWertMerker = Wert
                Else
                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    End If
                End If


            End If

        Catch ex As Exception
            ' Stores the full exception text, including the stack trace, for the host to read
            ' through FB_ErrorText. The function still returns 0.
            p_ErrorString = ex.ToString
        End Try

    End Function

    ''' <summary>
    ''' This overload has an empty body, ignores its arguments and returns 0.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH. www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.01.18"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes from Asc, takes the square root and rounds with CInt. For example,
    ''' "AB" gives 65 + 66 = 131, and sqrt(131) ≈ 11.45 becomes "11". An empty string returns ""
    ''' before the loop. A string long enough to push the sum past Integer.MaxValue raises
    ''' OverflowException under default checked arithmetic.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim CRC As Integer
        For i = 0 To t.Length - 1
            CRC = CRC + Asc(t.Substring(i, 1))
        Next
        CRC = CInt(Math.Sqrt(CRC))
        Return CRC.ToString
    End Function

    ''' <summary>
    ''' Nothing in this class assigns m_FB_RunningTime, so this property reads 0.
    ''' </summary>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports "DINT", and any other index, including negative ones, reports "INT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "DINT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2; every other index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name rather than a parameter text, here "data_management"
    ''' through the Categories lookup.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return ("Value")
                Case Else
                    Return ("")
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get

    End Property

    ''' <summary>
    ''' Indices 0 and 1 return "BIT" in upper case, while the fallback returns "Bit" with different
    ''' casing.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case Else
                    Return "Bit"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Because Index is concatenated, index 0 yields "modified0"; every other index yields
    ''' "unmodified".
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get

            Select Case Index

                Case 0
                    Return ("modified" & Index)
                Case Else
                    Return ("unmodified")

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Output indices 0 and 1 report 1; all others report 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case Else
                    Return 0


            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get

    End Property

    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Constant -1 regardless of the condition stored in FB_Condition.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1

        End Get

    End Property

    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 returns the German text; 1 and every other value return the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "DINT Wert Änderung überwachen"
                Case 1
                    Return "DINT check modifik. of value"
                Case Else
                    Return "DINT check modifik. of value"


            End Select

        End Get
    End Property


    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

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
            Return False

        End Get
    End Property

    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored, so one stored object is read and written whatever index is
    ''' passed.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm

        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before FB_Init or FB_Execute, since both call through it; FB_Execute's Try
    ''' block would catch the resulting NullReferenceException.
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

    ''' <summary>
    ''' Filled once in the constructor and read only by IN_Parameter_Description.
    ''' </summary>
    Dim Categories() As String
End Class
