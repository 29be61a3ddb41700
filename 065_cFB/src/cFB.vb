' Implements a flip-flop function block behind the IFB interface. FB_Init stores the parameter
' slot arrays, and VDF supplies the data interface; FB_Execute needs both, because it reads and
' writes only through m_IN, m_Out and VDF. On each rising edge of the set bit in input slot 1, a
' call inverts the Q and negated-Q bits in output slots 1 and 2. It also writes an integer from
' input slot 2 or 3 to output slot 3. While the set bit is low, each call repairs the bit pair so
' that negated Q is the complement of Q; the other members answer metadata queries or hold values
' the caller assigns.
Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Int32 = 1000
    Private m_Modus As Int32 = 0
    Private m_Error As Int32
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Int32
    Private m_Condition As Int32
    Private m_FB_RunningTime As Int64
    Private m_FB_NR As Int32
    ''' <summary>
    ''' Slot arrays filled by FB_Init, with indices 0 to 255. A caller array longer than 256 entries
    ''' makes FB_Init throw IndexOutOfRangeException. FB_Execute only reads input slots 1 to 3 and
    ''' output slots 1 to 3.
    ''' </summary>
    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB Tv_Flip_Flop"
    ''' <summary>
    ''' Both lengths are 3, which matches the three indices (0, 1, 2) answered by the Type, Optional
    ''' and Description properties below.
    ''' </summary>
    Private m_IN_Parameter_Length As Int32 = 3
    Private m_Out_Parameter_Length As Int32 = 3
    ''' <summary>
    ''' Set on the first call that sees the set input high, and cleared only on a call that sees it
    ''' low. This makes the outputs toggle once per rising edge instead of on every call.
    ''' </summary>
    Private m_Flank_high As Boolean
    ''' <summary>
    ''' Exposes p_ErrorString, where FB_Execute stores exception text. Execute never clears it, so
    ''' the last error stays until this setter or a later exception replaces it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText

        Get
            Return p_ErrorString

        End Get
        Set(ByVal value As String)
            p_ErrorString = value

        End Set
    End Property


    Public Sub New()


    End Sub




    Dim strMessageboxtext As String = ""

    Dim p_ErrorString As String = ""

    Public Property FB_Paused() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Int32)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get

    End Property

    ''' <summary>
    ''' S, Q and nQ are fields, so they survive between calls. If input slot 1 is unlinked (Anzahl
    ''' 0), S keeps its previous value, which starts as False. If output slot 1 is unlinked, the
    ''' toggle starts from the Q left by the previous call.
    ''' </summary>
    Dim S As Boolean = False
    Dim Q As Int32
    Dim nQ As Int32
    Dim Wert As Int32 = 0


    ''' <summary>
    ''' Slot numbers are reassigned inside FB_Execute before each use.
    ''' </summary>
    Dim EingangNR As Int32 = 1
    Dim Ausgang As Int32 = 1

    Private Enum CategorieType As Int32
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
    ''' Values run 0 to 14 from FB_No_condition to FB_Jahreswechsel, then restart at 30 with
    ''' FB_Bildwechsel. So FB_Startabgeschlossen is 31 and FB_LAST is 36.
    ''' </summary>
    Private Enum Conditions As Int32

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


        FB_Bildwechsel = 30

        FB_Startabgeschlossen

        FB_Beenden

        FB_FehlerCALROZO

        FB_Feldeingabe

        FB_LayerÄnderung

        FB_LAST

    End Enum
    ''' <summary>
    ''' Order matches the CategorieType numbering 0 to 9, so entry 1 is "logic", the category
    ''' reported by IN_Parameter_Description for index -1.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    ''' <summary>
    ''' Puts each caller entry at the same index in m_IN and m_Out, so FB_Execute can address slots
    ''' by fixed numbers. Slots beyond the caller's array length keep whatever they held before.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Int32) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        'Im IN_P struct sind die Eingabe Parameter abgespeicher. 
        'Der Out_P struct enthält die Ausgabeparameter
        'variableName.Length gibt die Anzahl der abgespeicherten Parameter an
        Dim I As Int32

        For I = 0 To IN_P.Length - 1
            m_IN(I) = IN_P(I)
        Next

        For I = 0 To Out_P.Length - 1
            m_Out(I) = Out_P(I)
        Next


    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

        'Hier kommt der Code zum Aufräumen nach der letzten Bedienung des FB hin
        'Wird am Ende von Bild 1 aufgerufen


    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

        'Hier kommen die Resetroutinen hin, die solange abgearbeitet werden,
        'biss ein? zurückgegeben wird

    End Function

    ''' <summary>
    ''' Evaluates the flip-flop once per call and returns 0 on every path. The paused branch returns
    ''' False, which converts to 0, and the other paths end without a Return. Any exception, such as
    ''' CInt on a non-numeric constant or an unset VDF, is caught and its text saved. Steps
    ''' completed before the throw, like setting the flank flag or writing the bit pair, stay in
    ''' effect.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        'Hier kommt die Programmlogik hin, die immer abgearbeitet wird. 
        ' im m_IN() struct-array sind die Eingabe Parameter abgespeicher. 

        'Der m_Out() struct-array enthält die Ausgabeparameter
        'variableName.Length gibt die Anzahl der abgespeicherten Parameter an




        Try

            'Falls diese Funktion durch FBPaused aus gesetzt wurde, dann 
            'sofort beenden
            If FB_Paused = True Then Return False
            EingangNR = 1
            If m_IN(EingangNR).Anzahl > 0 Then
                S = VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1)
            End If


            ' Rising-edge detection. The first call with S high sets m_Flank_high and toggles,
            ' while later calls with S still high leave through Exit Try without touching any
            ' output. Example: S over four calls as 0, 1, 1, 0 gives exactly one toggle, on the
            ' second call.
            If S = True Then

                If m_Flank_high = True Then
                    Exit Try
                Else
                    m_Flank_high = True

                End If

                ' Reads the current pair back from the data area, so a change made elsewhere to
                ' output slot 1 decides the toggle direction. An unlinked slot keeps the field
                ' value from the previous call.
                If m_Out(1).Anzahl > 0 Then
                    Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                End If
                If m_Out(2).Anzahl > 0 Then
                    nQ = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
                End If

                ' Toggle. Q 0 becomes 1 and the pair is written as 1/0; otherwise it is written as
                ' 0/1. The fifth WriteBitB argument carries the bit. A bit is written only when
                ' the slot's Anzahl is exactly 1, which is stricter than the above-0 test used for
                ' reading. Q is updated in memory either way, so the value selection below sees
                ' the new state.
                If Q = 0 Then

                    If m_Out(1).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If

                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If


                    Q = 1

                Else

                    If m_Out(1).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    End If

                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    End If

                    Q = 0

                End If




                ' Picks the value for output slot 3 from the new Q. Q 1 takes input slot 3 with
                ' default 0, and Q 0 takes input slot 2 with default 1. A non-empty Konstante wins
                ' over a linked integer, and the integer is read only when Anzahl exceeds 15.
                ' Example: slot 3 with Konstante "7" makes a toggle to Q 1 write 7, if output slot
                ' 3 passes the same above-15 test.
                If Q = 1 Then

                    EingangNR = 3
                    Wert = 0

                    If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then

                        Wert = CInt(m_IN(EingangNR).Konstante)

                    ElseIf m_IN(EingangNR).Anzahl > 15 Then

                        Wert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)

                    End If


                    Ausgang = 3

                    If m_Out(Ausgang).Anzahl > 15 Then


                        VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Wert, 0)
                    End If


                Else

                    EingangNR = 2
                    Wert = 1

                    If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then

                        Wert = CInt(m_IN(EingangNR).Konstante)

                    ElseIf m_IN(EingangNR).Anzahl > 15 Then

                        Wert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)

                    End If


                    Ausgang = 3

                    If m_Out(Ausgang).Anzahl > 15 Then


                        VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Wert, 0)
                    End If

                End If


                ' Leaves the Try so that the consistency check below runs only on calls where S is
                ' low.
                Exit Try

            Else

                ' Re-arms edge detection, then falls through to the consistency check of the
                ' output pair.
                m_Flank_high = False

            End If

            ' With S low, nQ is first derived as the inverse of Q. If output slot 2 is linked, its
            ' stored bit then replaces that value, so a mismatch between the two outputs shows up
            ' below.
            If m_Out(1).Anzahl > 0 Then
                Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                If Q = 1 Then
                    nQ = 0
                End If
                If Q = 0 Then
                    nQ = 1
                End If
            End If


            If m_Out(2).Anzahl > 0 Then
                nQ = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
            End If

            ' Repairs an inconsistent pair in favour of Q. Both 0 sets negated Q to 1, and both 1
            ' sets negated Q to 0, while Q is rewritten with its own value. Example: Q 1 and nQ 1
            ' end as Q 1 and nQ 0. A pair that is already complementary is not written.
            If Q = 0 And nQ = 0 Then

                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If

                If m_Out(2).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If

            End If


            If Q = 1 And nQ = 1 Then

                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                End If

                If m_Out(2).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If


            End If

        Catch ex As Exception

            ' ex.ToString keeps the exception type, message and stack trace, not just the message.
            p_ErrorString = ex.ToString

        End Try

    End Function
    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function


    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get

    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Automation GmbH, www.sample-automation.example"
        End Get

    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get

    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.14"
        End Get

    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Adds the Asc code of every character, takes the square root, and stores the Double back into
    ''' an Int32, which rounds to the nearest integer. Example: "AB" gives 65 + 66 = 131, whose
    ''' square root is about 11.45, so the result is "11". An empty string returns an empty string,
    ''' not "0".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If t.Length = 0 Then

            Return ""

        End If


        Dim CRC As Int32

        For I As Int32 = 0 To t.Length - 1

            CRC += Asc(t.Substring(I, 1))

        Next


        CRC = Math.Sqrt(CRC)


        Return CRC.ToString


    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get

            Return m_FB_RunningTime

        End Get
    End Property

    ''' <summary>
    ''' Zero-based input types: index 0 is a bit, 1 and 2 are integers, and any other index falls
    ''' back to BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index

                Case 0
                    Return "BIT"

                Case 1, 2
                    Return "INT"

                Case Else
                    Return "BIT"


            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps index 0 to 2, indices 1 and 2 to 1, and every other index to 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get

            Select Case Index

                Case 0

                    Return 2

                Case 1, 2

                    Return 1


                Case Else
                    Return 0
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Index -1 is answered with the block's category instead of a parameter label. Indices 0 to 2
    ''' give the labels, and any other index gives an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index

                Case -1

                    Return Categories(1)


                Case 0
                    Return "S"
                Case 1
                    Return "off value"
                Case 2
                    Return "on value"


                Case Else
                    Return ""

            End Select

        End Get

    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get

            Return m_IN_Parameter_Length

        End Get

    End Property

    ''' <summary>
    ''' Outputs 0 and 1 are the bit pair and output 2 is the integer value. Unknown indices default
    ''' to BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type

        Get
            Select Case Index

                Case 0, 1
                    Return "BIT"

                Case 2
                    Return "INT"

                Case Else
                    Return "BIT"


            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description


        Get
            Select Case Index

                Case 0
                    Return "Q"
                Case 1
                    Return "Q neg."
                Case 2
                    Return "value"



                Case Else
                    Return ""

            End Select
        End Get

    End Property
    ''' <summary>
    ''' Only output index 0 returns 1; indices 1, 2 and every other index return 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get

            Select Case Index

                Case 0

                    Return 1

                Case 1, 2

                    Return 0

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

    Public Property FB_Condition() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get

            Return m_Condition

        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property


    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust

        Get

            Return -1

        End Get

    End Property

    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID

        Get
            Return m_LanguageID

        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description

        Get
            ' Only IDs 0 and 1 are matched explicitly; any other ID gets the same text as ID 1.
            Select Case m_LanguageID
                Case 0
                    Return "T value Flip-Flop"

                Case 1
                    Return "T value flip-flop"

                Case Else
                    Return "T value flip-flop"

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

    Public Property FB_Timeout() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Timeout

        Get
            Return m_Timeout

        End Get
        Set(ByVal Value As Int32)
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
    ''' Neither accessor uses the Form argument, so one stored object is returned whatever is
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
    ''' Every read and write in FB_Execute goes through this interface. It must be set before
    ''' Execute touches a linked slot, or the resulting exception ends that call and is recorded in
    ''' FB_ErrorText.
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
