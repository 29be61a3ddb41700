' Implements a function block that turns up to sixteen integer inputs into each one's share of
' their total, scaled so that all shares together come to 10000. FB_Init copies the host's input
' and output parameter entries into m_IN and m_Out. The host supplies the VDF accessor. Each
' FB_Execute call takes its inputs from constants or from VDF, sums them and writes each share
' back through VDF. The other members answer the host's metadata queries with fixed values or hold
' whatever the host sets on them. FB_Init and the VDF setter must both run before FB_Execute,
' which relies on them.
Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer                  'Error-Nr.
    Private m_Fehlerstring As String            'Error-String
    Private m_BinNochDran As Boolean            'Helper
    Private Helper As Boolean                   'Helper
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    Public p_ErrorString As String = ""
    ''' <summary>
    ''' These are fixed 256-entry buffers filled by FB_Init. FB_Execute reads only indices 1 through
    ''' m_IN_Parameter_Length, so entry 0 is copied but never read.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Percent INT"
    ''' <summary>
    ''' This value sets the loop bounds in FB_Execute and the value reported by IN_Parameter_Length.
    ''' Raising it above 16 also needs Werte_INT enlarged, since that array ends at index 16.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 16
    ''' <summary>
    ''' The array is indexed by CategorieType values, so its order must match that enum.
    ''' IN_Parameter_Description(-1) reads entry 3 this way.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Private m_MainForm As Object
    ''' <summary>
    ''' The codes are explicit and 15 to 29 are unassigned. m_Condition keeps any integer the host
    ''' sets through FB_Condition, with no check against these codes.
    ''' </summary>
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


    ''' <summary>
    ''' The getter has no Return statement and so yields 0, and the setter discards its value.
    ''' </summary>
    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Entries are copied element by element into the fixed buffers, so each array may hold at most
    ''' 256 entries before an index falls past the end.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    ''' <summary>
    ''' The function has no body, so it returns 0 and changes no state.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' No value is ever assigned, so the function returns 0 on every path. Failures show only
    ''' through p_ErrorString, which is what FB_ErrorText returns.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Function
            ' Indices 1 to 16 are filled, matching the loop bounds, while index 0 stays 0.
            Dim Werte_INT(16) As Integer
            Dim Summe As Integer
            Dim Faktor As Single
            Dim Percent As Integer
            ' In the first pass, a non-empty Konstante takes precedence and is parsed with CInt;
            ' otherwise an entry whose Anzahl exceeds 15 is read from VDF. Inputs meeting neither
            ' test add nothing to Summe. A Konstante that CInt cannot parse throws, and the Catch
            ' then ends the call before any output is written.
            For i As Integer = 1 To m_IN_Parameter_Length
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    Werte_INT(i) = CInt(m_IN(i).Konstante)
                    Summe += Werte_INT(i)
                    Continue For
                ElseIf m_IN(i).Anzahl > 15 Then
                    Werte_INT(i) = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                    Summe += Werte_INT(i)
                End If
            Next
            ' Faktor is the sum divided by 10000, so dividing a value by it gives that value's
            ' share in units of 1/10000 of the total. For example, inputs 1 and 3 give Summe 4 and
            ' Faktor 0.0004, so the outputs are 2500 and 7500. When Summe is zero or negative,
            ' Faktor stays 0.
            If Summe > 0 Then Faktor = Summe / 10000
            ' The second pass repeats the first pass's tests, so only inputs counted in Summe
            ' produce an output. It writes only where the matching output entry's Anzahl exceeds
            ' 15.
            For i As Integer = 1 To m_IN_Parameter_Length
                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    If m_Out(i).Anzahl > 15 Then
                        ' An Integer used as a condition is true when it is nonzero, so a zero
                        ' input writes 0 without dividing. A nonzero input with Faktor 0 divides
                        ' to infinity, and the conversion to Integer then throws
                        ' OverflowException. The Catch ends the pass there, so later outputs are
                        ' not written.
                        If Werte_INT(i) Then
                            ' The Single quotient is rounded to the nearest Integer on assignment.
                            Percent = Werte_INT(i) / Faktor
                        Else
                            Percent = 0
                        End If
                        VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, Percent, 0)
                        Continue For
                    End If
                ElseIf m_IN(i).Anzahl > 15 Then
                    Dim Str As String = "Nr - " & i & " = " & Werte_INT(i)
                    If m_Out(i).Anzahl > 15 Then
                        If Werte_INT(i) Then
                            Percent = Werte_INT(i) / Faktor
                        Else
                            Percent = 0
                        End If
                        VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, Percent, 0)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The full exception text, including the stack trace, replaces any earlier message.
            ' FB_Execute never clears it on a later successful pass.
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' The function has no body, so it returns 0 and leaves its ByRef arguments unchanged.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "John Doe"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH. www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property


    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.10.07"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the character code of each character, takes the square root and stores it in an Int32,
    ''' which rounds to the nearest integer. For example, "AB" gives 65 + 66 = 131, whose square
    ''' root is about 11.45, so the result is "11". An empty string returns an empty string rather
    ''' than "0".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim summe As Int32
        For i As Integer = 0 To t.Length - 1
            summe = summe + Asc(t.Substring(i, 1))
        Next
        summe = System.Math.Sqrt(summe)
        Return summe.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    ''' <summary>
    ''' Every index, inside or outside the range, reports INT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Indices 0 to 15 report 1 and any other index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 asks for the block's category and returns the math_functions entry of Categories.
    ''' Indices 0 to 15 get a numbered name such as Value3, and any other index gets plain Value.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.math_functions)
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    Return "Value" & Index
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 15 get names such as Percent3, and any other index gets an empty string.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    Return "Percent" & Index
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 15 report 1 and any other index reports 0, the same as the input side.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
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

    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' German gets its own text, while English and any other language ID share the English
            ' text.
            Select Case m_LanguageID
                Case IFB.ELanguage.German
                    Return "INT - Prozent"
                Case IFB.ELanguage.English
                    Return "INT percent"
                Case Else
                    Return "INT percent"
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

    ''' <summary>
    ''' The Form argument plays no part, and both get and set act on the single m_MainForm field.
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
    ''' This must be set before FB_Execute, which calls ReadInt and WriteInt on it. If it is Nothing
    ''' there, the exception is raised inside the Try and ends up in p_ErrorString.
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

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property
End Class
