' Implements a counting function block: each rising edge on one bit input adds one to a counter,
' each rising edge on another subtracts one, and a third bit input resets it. The host fills the
' parameter slots through FB_Init, attaches the data interface through the VDF property, and then
' calls FB_Execute repeatedly. All values are read and written through VDF. Edge memory and the
' cached counter are fields, so they persist between calls. The remaining properties describe the
' block's inputs, outputs, category and texts to the host.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    ''' <summary>
    ''' Each member's value is the index of the matching text in Categories; for example,
    ''' math_functions = 3 selects "math_functions".
    ''' </summary>
    Private Enum CategorieType
        none = 0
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
    ''' Numbering runs from 0 (FB_No_condition) to 14 (FB_Jahreswechsel), then restarts at 30 with
    ''' FB_Bildwechsel, so FB_LAST is 36.
    ''' </summary>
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
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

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

    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    ''' <summary>
    ''' Slots 0 to 255 hold the parameter records copied in by FB_Init; FB_Execute reads input slots
    ''' 1 to 5 and output slots 1 to 3.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB Flank_count"

    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 3

    ''' <summary>
    ''' PlFlanke and MiFlanke hold the last seen state of the plus and minus inputs, so each high
    ''' level counts once. m_Counter caches the count; when output 1 is not a DINT, the count lives
    ''' only here.
    ''' </summary>
    Private m_Counter As Integer, PlFlanke As Boolean, MiFlanke As Boolean
    Private MaxWert As Integer, MinWert As Integer, iEing As Integer

    Private strMessageboxtext As String = ""

    Private p_ErrorString As String = ""

    Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Indexed by CategorieType, so the order must match the enum.
    ''' </summary>
    Private Categories() As String = New String(9) {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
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

    ''' <summary>
    ''' Copies the host's records element by element into the fixed arrays. Arrays longer than 256
    ''' entries would run past m_IN or m_Out and throw. Bedingung is not used here.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        'Übernahme des VDF_Satzes in die im FB verwendeten Parameter
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)   'IN 
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)   'OUT
        Next
    End Sub

    Sub FB_Close() Implements IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
        'Reset wird zB vor einem Neubeginn aufgerufen (Python-Hardcopy!)
    End Function

    ''' <summary>
    ''' Works in a fixed order: reset, then increment, then decrement, so a reset and an edge in the
    ''' same call leave the count at 1 or -1. Whether a slot is used depends on its Anzahl. The
    ''' result is always 0.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Dim RetVal As Integer

        If FB_Paused = -1 Then Return RetVal
        ' Reset is level-triggered, but the code clears the reset bit itself, so the request is
        ' consumed once. It also zeroes the counter and clears both threshold bits.
        If m_IN(3).Anzahl > 0 Then
            If VDF.ReadBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1) = 1 Then
                VDF.WriteBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1, 0, 0)
                m_Counter = 0
                ' The counter is written only when Anzahl exceeds 31, which is the DINT case used
                ' by ReadDint and WriteDint.
                If m_Out(1).Anzahl > 31 Then VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                If m_Out(3).Anzahl > 0 Then VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
            End If
        End If

        ' Rising-edge detection: the count acts only when the bit reads 1 and PlFlanke is still
        ' False. Any read other than 1 re-arms it on the next call.
        If m_IN(1).Anzahl > 0 Then
            If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                If PlFlanke = False Then
                    ' The stored DINT is reread first, so a value changed elsewhere in VDF becomes
                    ' the base for the increment.
                    If m_Out(1).Anzahl > 31 Then m_Counter = VDF.ReadDint(m_Out(1).GR, m_Out(1).PV)
                    ' Saturates at Integer.MaxValue instead of overflowing; at the limit the edge
                    ' is still consumed but nothing is written.
                    If m_Counter < Integer.MaxValue Then
                        m_Counter += 1
                        If m_Out(1).Anzahl > 31 Then VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                    End If
                    PlFlanke = True

                    ' The maximum is taken from a constant if one is given, else from a DINT when
                    ' Anzahl exceeds 31, else from an Int when it exceeds 15. A constant that CInt
                    ' cannot convert throws out of FB_Execute.
                    iEing = 4
                    MaxWert = Integer.MaxValue
                    If m_IN(iEing).Konstante IsNot Nothing AndAlso m_IN(iEing).Konstante.Length > 0 Then  'Konstante
                        MaxWert = CInt(m_IN(iEing).Konstante)
                    ElseIf m_IN(iEing).Anzahl > 31 Then
                        MaxWert = VDF.ReadDint(m_IN(iEing).GR, m_IN(iEing).PV)
                    ElseIf m_IN(iEing).Anzahl > 15 Then
                        MaxWert = VDF.ReadInt(m_IN(iEing).GR, m_IN(iEing).PV)
                    End If

                    ' Integer.MaxValue means no threshold, so the max bit is never set then.
                    ' Example: with constant "5", the edge that takes the count from 4 to 5 sets
                    ' output 2. Only the reset clears the bit again.
                    If MaxWert < Integer.MaxValue Then
                        If m_Counter >= MaxWert Then
                            If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If
                    End If
                End If
            Else
                ' Re-arms the plus edge, so the next 1 counts again.
                PlFlanke = False
            End If
        End If

        ' Mirror of the plus path: input 2 decrements, input 5 supplies the minimum, and output 3
        ' signals it.
        If m_IN(2).Anzahl > 0 Then
            If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                If MiFlanke = False Then
                    If m_Out(1).Anzahl > 31 Then m_Counter = VDF.ReadDint(m_Out(1).GR, m_Out(1).PV)
                    ' Stops at Integer.MinValue; further minus edges leave the count unchanged.
                    If m_Counter > Integer.MinValue Then
                        m_Counter -= 1
                        If m_Out(1).Anzahl > 31 Then VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                    End If
                    MiFlanke = True

                    iEing = 5
                    MinWert = Integer.MinValue
                    If m_IN(iEing).Konstante IsNot Nothing AndAlso m_IN(iEing).Konstante.Length > 0 Then  'Konstante
                        MinWert = CInt(m_IN(iEing).Konstante)
                    ElseIf m_IN(iEing).Anzahl > 31 Then
                        MinWert = VDF.ReadDint(m_IN(iEing).GR, m_IN(iEing).PV)
                    ElseIf m_IN(iEing).Anzahl > 15 Then
                        MinWert = VDF.ReadInt(m_IN(iEing).GR, m_IN(iEing).PV)
                    End If

                    ' Integer.MinValue means no minimum. Example: minimum "-2" with the count at
                    ' -1: the next minus edge gives -2, and -2 <= -2 sets output 3.
                    If MinWert > Integer.MinValue Then
                        If m_Counter <= MinWert Then
                            If m_Out(3).Anzahl > 0 Then VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                        End If
                    End If
                End If
            Else
                MiFlanke = False
            End If
        End If
    End Function

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
        'Wird aufgrund des Bedingungsparameters (z.B. Alle 2 Sekunden) von VIPROG aufgerufen
    End Function

    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Beispiel Automation GmbH, www.beispiel-automation.example" 'c für Kopierrecht-Zeichen tippen Sie im Wingdings-Zeichensatz ein "Ã"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the character codes from Asc and returns the square root, rounded by CInt, as text.
    ''' Example: "AB" gives 65 + 66 = 131, and the square root 11.45 becomes "11". An empty string
    ''' returns "".
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements IFB.FB_CRC
        ' Berechnung einer CRC einer Zeichenfolge
        If t.Length = 0 Then Return ""
        Dim i As Integer, crc As Integer
        For i = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(i, 1))
        Next
        ' CInt rounds half to even, so a root of exactly n.5 rounds to the even neighbour.
        crc = CInt(Math.Sqrt(crc))
        Return crc.ToString
    End Function

    ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime

        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Indexes 3 and 4, the threshold inputs, are DINT; every other index, including out-of-range
    ''' ones, reports BIT.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "BIT"
                Case 2 : Return "BIT"
                Case 3 : Return "DINT"
                Case 4 : Return "DINT"
            End Select
            Return "BIT"

        End Get
    End Property

    ''' <summary>
    ''' Only index 0 reports 2; every other input reports 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 2
                Case Else : Return 0
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 is the category lookup rather than a parameter description, and it
                ' resolves to "math_functions" through the enum.
                Case -1 : Return Categories(CategorieType.math_functions)
                Case 0 : Return "flank plus"
                Case 1 : Return "flank minus"
                Case 2 : Return "Reset"
                Case 3 : Return "Max. threshold"
                Case 4 : Return "Min. threshold"
            End Select
            Return ""
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_length
        Get
            Return m_IN_Parameter_Length  '=: Insgesamt Igrund, Index, Offset, PV,DT,LL,Konstante --> das macht 7 Parameter!
        End Get
    End Property

    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                ' Index 0 is the counter, reported as DINT to match the DINT writes in FB_Execute;
                ' indexes 1 and 2 are the max and min flags.
                Case 0 : Return "DINT"
                Case 1 : Return "BIT"
                Case 2 : Return "BIT"
            End Select
            Return "BIT"
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.OUT_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "flank counter"
                Case 1 : Return "max."
                Case 2 : Return "min."
            End Select
            Return ""
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                ' As with the inputs, only the first slot reports 2.
                Case 0 : Return 2
                Case 1 : Return 0
                Case 2 : Return 0
            End Select
            Return 0
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.OUT_Parameter_length
        Get
            Return m_Out_Parameter_Length 'da Size_in und Size_Out nicht übereinstimmen können, wird die jeweilige Länge des Paramterarrays übergeben..sonst weiss VIPROG nicht, wieviel Parameter übergeben werden
        End Get
    End Property

    Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
            'Vorbesetzung der Bedingung; Bei einem FB mit einem anderen Zwang, muss er hier in Form von
            'FB_Bedingung=2 !!!!!!! festgelegt werden! Z.B: Hack-FB
        End Set
    End Property

    ''' <summary>
    ''' Always reports 1, whatever value FB_Condition holds.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return 1 'kein Zwang...kann als Bedingung z.B. von TMR verwendet werden
        End Get
    End Property


    Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
            '0 ist deutsch, 1 ist englisch
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' LanguageID 0 yields German; 1 and any other value fall back to English.
            Select Case m_LanguageID
                Case 0 : Return "Flankenzähler"
                Case 1 : Return "flank counter"
                Case Else : Return "flank counter"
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
            'Ist ein graphischer Ausdruck auf einem Formular möglich?
            Return False
        End Get
    End Property

    Private m_MainForm As Object

    ''' <summary>
    ''' The Form argument is ignored; the getter and setter share one stored object.
    ''' </summary>
    Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get

            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute calls through this property without a null check, so the host must assign it
    ''' before the first execution.
    ''' </summary>
    Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property


    Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property


    Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value

        End Set
    End Property

    Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
