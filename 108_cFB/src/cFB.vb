' Implements a host-loaded function block that compares a real value against a lower and an upper
' limit and drives four bit outputs. The host passes parameter descriptors through FB_Init,
' assigns the VDF interface, and then calls the parameterless FB_Execute. FB_Execute reads the
' value and the limits through VDF or constants, writes two level bits on every call, and writes
' two edge bits only when a limit state changes. The other members describe the block to the host:
' parameter counts, types, labels, optional flags and fixed metadata. Two Static flags inside
' FB_Execute keep the edge state between calls, and any failure text ends up in FB_ErrorText.
Imports System.Globalization
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "Variables"

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Default timeout handed to the host through FB_Timeout; nothing in this class reads it
    ''' itself.
    ''' </summary>
    Private m_Timeout As Int32 = 1000
    Private m_Modus As Int32 = 0
    Private m_Error As Int32
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer


    ''' <summary>
    ''' Both arrays hold 256 descriptors (indexes 0 to 255), filled by FB_Init; FB_Execute reads
    ''' input slots 1 to 3 and output slots 1 to 4.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Greater_Less REAL"
    ''' <summary>
    ''' Counts reported to the host through IN_Parameter_Length and Out_Parameter_Length; they match
    ''' the three inputs and four outputs that the description properties label.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 3
    Private m_Out_Parameter_Length As Integer = 4
    Private strMessageboxtext As String = ""

#End Region

#Region " Interface function"
    Private p_ErrorString As String = ""
    Public Property [FB_ErrorText]() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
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
        controlling
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Members without an explicit value count up from 0, so the first group runs from 0 to 14,
    ''' FB_Bildwechsel is pinned at 30, and the following members continue 31 to 35 with FB_LAST at
    ''' 36.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition

        FB_Zyklisch                  ' Zyklisch
        FB_VDF_BEDINGUNG             ' VDF_BEDINGUNG

        FB_Sekuendlich               ' Sekündlich
        FB_Sekuendlich_10            ' 10 sekündlich
        FB_Minütlich                 ' Minütlich
        FB_Minütlich_5               ' 5 minütlich
        FB_Minütlich_10              ' 10 minütlich
        FB_Minütlich_15              ' 15 minütlich
        FB_Stündlich                 ' Stündlich
        FB_Tageswechsel              ' Tageswechsel
        FB_TagesAbschluss            ' TagesAbschluss
        FB_Wochenwechsel             ' Wochenwechsel
        FB_Monatswechsel             ' Monatswechsel
        FB_Jahreswechsel             ' Jahreswechsel


        FB_Bildwechsel = 30          ' Bildwechsel
        FB_Startabgeschlossen        ' Startabgeschlossen
        FB_Beenden                   ' Beenden
        FB_FehlerCALROZO                 ' FehlerCALROZO
        FB_Feldeingabe               ' Feldeingabe
        FB_LayerÄnderung             ' LayerÄnderung

        FB_LAST
    End Enum

    ''' <summary>
    ''' The order must stay in step with CategorieType, because IN_Parameter_Description indexes
    ''' this array with an enum member, e.g. data_management (3) returns "data_management".
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    ''' <summary>
    ''' The getter yields Nothing, which for Integer reads as 0, and the setter discards the value
    ''' it is given.
    ''' </summary>
    Public Property [FB_Paused]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

            Return Nothing

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public ReadOnly Property [FB_Threaded]() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get

            Return 0

        End Get
    End Property

    ''' <summary>
    ''' Copies each caller descriptor into the same index of m_IN and m_Out; arrays with more than
    ''' 256 elements raise an index exception here, and Bedingung is not stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim loopx As Integer
        For loopx = 0 To IN_P.Length - 1
            m_IN(loopx) = IN_P(loopx)
        Next
        For loopx = 0 To Out_P.Length - 1
            m_Out(loopx) = Out_P(loopx)
        Next

    End Sub

    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub

    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset


    End Function

    ''' <summary>
    ''' Returns 0 on success and 1 on any exception, with the failing step number and the message
    ''' left in FB_ErrorText; VDF must be assigned before any slot with Anzahl &gt; 0 is used.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Dim step_ As Integer
        Dim v As Double
        Dim m_Min As Double
        Dim m_Max As Double

        Try
            If FB_Paused = True Then Exit Function

            step_ = 1

            ' When the value slot is not wired (Anzahl = 0), v stays 0 and is still compared
            ' against the limits below.
            If m_IN(1).Anzahl > 0 Then
                v = VDF.ReadReal(m_IN(1).GR, m_IN(1).PV)
            End If

            step_ = 2
            ' Default lower limit is the most negative Single value, so with no Min configured the
            ' "below Min" outputs stay 0 for any value read as a real.
            m_Min = -3.4028234663852886E+38
            ' Static locals keep their value between calls on the same instance; low2high records
            ' "currently below Min" and high2low records "currently above Max" for the edge
            ' outputs.
            Static high2low As Boolean = False
            Static low2high As Boolean = False
            'Min in Konstante in
            If m_IN(2).Konstante IsNot Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                If Not DoubleTryParse(m_IN(2).Konstante, m_Min) Then
                    Throw New FormatException("Min Value: " & m_IN(2).Konstante)
                End If
            ElseIf m_IN(2).Anzahl > 0 Then
                m_Min = VDF.ReadReal(m_IN(2).GR, m_IN(2).PV)
            End If

            step_ = 3
            ' Default upper limit is the largest Single value, so an unconfigured Max keeps the
            ' "above Max" outputs at 0.
            m_Max = 3.4028234663852886E+38
            'Max in Konstante in
            If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                If Not DoubleTryParse(m_IN(3).Konstante, m_Max) Then
                    Throw New FormatException("Max Value: " & m_IN(3).Konstante)
                End If
            ElseIf m_IN(3).Anzahl > 0 Then
                m_Max = VDF.ReadReal(m_IN(3).GR, m_IN(3).PV)
            End If


            ' The step numbers only mark progress for the error text; any exception after this
            ' point up to the end reports step 6 or 7.
            step_ = 4

            step_ = 6

            ' Level output: written on every call, 1 while v < Min and 0 otherwise; the comparison
            ' is strict, so v equal to Min gives 0. The two WriteBitB calls differ only in their
            ' fifth argument.
            If m_Out(1).Anzahl > 0 Then
                If v < m_Min Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If
            End If
            step_ = 7

            ' Level output for the upper limit, again strict: with Max = 20, v = 20 writes 0 and v
            ' = 20.1 writes 1.
            If m_Out(2).Anzahl > 0 Then
                If v > m_Max Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If

            ' Edge output: written only on a transition. With Min = 10, v = 5 writes 1 and sets
            ' low2high; a later v = 6 writes nothing; v = 15 then writes 0 and clears low2high.
            If m_Out(3).Anzahl > 0 Then
                If v < m_Min Then
                    If low2high = False Then
                        low2high = True
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                    End If
                Else
                    If low2high = True Then
                        low2high = False
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                    End If
                End If
            End If

            ' Same transition logic for the upper limit using high2low, so the bit is written once
            ' when v first exceeds Max and once when it falls back to Max or below.
            If m_Out(4).Anzahl > 0 Then
                If v > m_Max Then
                    If high2low = False Then
                        high2low = True
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                    End If
                Else
                    If high2low = True Then
                        high2low = False
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)
                    End If
                End If
            End If

        Catch ex As Exception

            ' Error text format is "<step> <message>", e.g. "2 Min Value: abc" after an unparsable
            ' Min constant.
            p_ErrorString = step_.ToString & " " & ex.Message.ToString
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Returns False for an empty string and leaves dbl unchanged; any exception, including a
    ''' Nothing argument, sets dbl to -1 and returns False.
    ''' </summary>
    Public Function DoubleTryParse(strVal As String, ByRef dbl As Double) As Boolean
        'Convert Culture
        Try
            If strVal.Length < 1 Then
                DoubleTryParse = False
                Exit Function
            Else
                ' Strings with a point or a comma are normalised to the current culture's decimal
                ' separator and then converted with the current culture; strings without either
                ' are parsed with invariant culture.
                If InStr(1, strVal, ".") > 0 OrElse InStr(1, strVal, ",") > 0 Then
                    'Zahlen enthält Punkt oder Komma
                    Dim p As Double = 3.14
                    ' Probes the current culture: if "3.14" converts to 3.14, commas become
                    ' points, so "1,5" becomes "1.5" and yields 1.5; otherwise, if "3,14"
                    ' converts, points become commas.
                    If CDbl("3.14") = p Then
                        strVal = strVal.Replace(",", ".") ' Punkte
                    ElseIf CDbl("3,14") = p Then
                        strVal = strVal.Replace(".", ",") ' Kommata.
                    End If

                    ' Implicit String-to-Double conversion using the current culture; a string
                    ' that still carries two separators after the replacement, such as "1,234.5"
                    ' turned into "1.234.5", throws and lands in the catch.
                    dbl = strVal
                Else
                    dbl = Double.Parse(strVal, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                End If

                DoubleTryParse = True
            End If
        Catch ex As Exception
            dbl = -1
            DoubleTryParse = False
        End Try
    End Function

    ''' <summary>
    ''' Rejects any text containing a colon with -1 and False; everything else is parsed with
    ''' invariant culture, so the decimal separator must be a point, and parse failures also give -1
    ''' and False.
    ''' </summary>
    Public Function SingleTryParse(ByVal strVal As String, ByRef sng As Single) As Boolean
        'convert Culture
        Try
            If InStr(1, strVal, ":") > 0 Then
                sng = -1
                SingleTryParse = False
            Else
                sng = Single.Parse(strVal, Globalization.CultureInfo.InvariantCulture.NumberFormat)
                SingleTryParse = True
            End If
        Catch ex As Exception
            sng = -1
            SingleTryParse = False
        End Try
    End Function

    ''' <summary>
    ''' This overload returns 0 and leaves its ByRef arguments as they were; the work happens in the
    ''' parameterless FB_Execute.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property [FB_Vendor]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "J.Doe"
        End Get
    End Property

    Public ReadOnly Property [FB_Copyright]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    Public ReadOnly Property [FB_Version]() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property [FB_DateCreated]() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.11.10"
        End Get
    End Property

    Public ReadOnly Property [FB_IsLicensed] As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the character codes of every character and returns the square root rounded to an
    ''' Integer, e.g. "AB" gives 65 + 66 = 131, √131 ≈ 11.45, result "11"; an empty string returns
    ''' "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim loopx As Integer
        Dim crc As Integer
        If t.Length = 0 Then
            Return ""
        End If

        For loopx = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(loopx, 1))
        Next
        ' Assigning the Double root to an Integer rounds to the nearest whole number, with halves
        ' going to the even neighbour.
        crc = Math.Sqrt(crc)
        Return crc.ToString
    End Function

    Public ReadOnly Property [FB_RunningTime]() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Type](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Indexes 0 to 2 are the value, Min and Max inputs and report REAL; any other index
            ' reports BIT.
            Select Case Index
                Case 0, 1, 2
                    Return "REAL"
            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Optional](ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Index 0 returns 2 and every other index returns 1.
            Select Case Index
                Case 0
                    Return 2 ' Standardwert gegeben und munkelt öfter mal
                Case Else
                    Return 1 ' Dieser Paramater ist Pflicht 
            End Select
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Description](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 is not a parameter; it returns the block's category name from the
                ' Categories array.
                Case -1

                    Return Categories(CategorieType.data_management)

                Case 0
                    Return "Value"
                Case 1
                    Return "Min Value"
                Case 2
                    Return "Max Value"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property [IN_Parameter_Length]() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property [Out_Parameter_Type](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            ' Every index, listed or not, reports BIT.
            Select Case Index
                Case 0, 1, 2, 3
                    Return "BIT"
            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property [Out_Parameter_Description](ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Min Threshold"
                Case 1
                    Return "Max Threshold"
                Case 2
                    Return "Min change flank"
                Case 3
                    Return "Max Change flank"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property [OUT_Parameter_Optional](ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get

            ' The four outputs return 1; any index outside 0 to 3 returns 0.
            Select Case Index
                Case 0, 1, 2, 3
                    Return 1
            End Select
            Return 0
        End Get
    End Property
    Public ReadOnly Property [Out_Parameter_Length]() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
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
            ' Always evaluates to -1.
            Return ((1 * -1))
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
            ' Language 0 returns the German text; every other language ID, including 1, returns
            ' the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Größer / Kleiner Werte erkennen"
                Case 1
                    Return "check greater / less values"
            End Select
            Return "check greater / less values"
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

    Private m_MainForm As Object

    ''' <summary>
    ''' The Form argument is ignored; get and set both work on the single m_MainForm field.
    ''' </summary>
    Public Property [FB_MainForm](ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Host-supplied data interface; FB_Execute uses it for every ReadReal and WriteBitB call, so
    ''' it must be set before execution whenever a slot is wired.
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

#End Region

End Class
