' Implements a function block that checks whether up to fourteen integer inputs are all equal and
' reports the result through two complementary bit outputs and one integer output. The host passes
' the parameter links to FB_Init and sets the VDF data access object, then calls the parameterless
' FB_Execute. FB_Execute reads constants or linked variables, compares them and writes the outputs
' through VDF. The descriptor properties (types, descriptions, optional flags and lengths) tell
' the host how many slots exist and what each one holds. Exceptions raised during execution are
' caught and their text is exposed through FB_ErrorText.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    '*******************************************************************************************
    'All Input and output Variables
    Private m_VDF As IVDF
    ''' <summary>
    ''' Host-supplied service objects; FB_Execute uses only VDF, for every read and write of a
    ''' linked variable.
    ''' </summary>
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    '*******************************************************************************************

    Private m_Timeout As Integer = 1000 'long running FB will be killed after timeout in ms
    Private m_Modus As Integer = 0 'normal execution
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
    ''' Local copies of the host's parameter links, filled by FB_Init with 256 entries each.
    ''' FB_Execute reads only input slots 1 to 16 and output slots 1 to 3.
    ''' </summary>
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB Compare_INT"
    ''' <summary>
    ''' Reported to the host through IN_Parameter_Length and Out_Parameter_Length; these match the
    ''' 16 input and 3 output descriptors below.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 16
    Dim m_Out_Parameter_Length As Integer = 3
    ''' <summary>
    ''' Working state of FB_Execute. As class fields these keep their values from one call to the
    ''' next, so EqWwert, for example, still holds the previous result when no input slot supplies a
    ''' value.
    ''' </summary>
    Dim ErsterW As Boolean = False
    Dim ErstWert As Integer
    Dim NeuerW As Boolean = False
    Dim NeuWert As Integer
    Dim Inx As Integer
    Dim Gleich As Boolean = False
    Dim EingangNr As Integer
    Dim AusgangNr As Integer
    Dim EqWwert As Integer
    Dim UnEqWwert As Integer

    Private Enum Conditions As Integer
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
        FB_Feldeingabe = 34   ' Eingabe in einem Feld durch den Operator. Der FB wird aufgerufen, wenn Feldinhalt geändert wurde.
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum
    ''' <summary>
    ''' Each value is used as an index into the Categories array, so this enum and that array must
    ''' list the same names in the same order.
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
        controlling
        handling_input_ass
    End Enum
    Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0 'not allowed to run multiple Instances of this FB in parallel
        End Get
    End Property
    ''' <summary>
    ''' Indexed by CategorieType. For example, data_management = 2 selects "data_management", which
    ''' IN_Parameter_Description(-1) returns to the host.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    ''' <summary>
    ''' Copies each link entry by position, index 0 included, into m_IN and m_Out. More than 256
    ''' entries in either array would raise IndexOutOfRangeException here, and Bedingung is not
    ''' used.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For A As Integer = 0 To IN_P.Length - 1
            m_IN(A) = IN_P(A)
        Next
        For A As Integer = 0 To Out_P.Length - 1
            m_Out(A) = Out_P(A)
        Next

    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Holds the exception text written by FB_Execute's Catch block. Nothing in this class clears
    ''' it, so it keeps the last error until the host sets it.
    ''' </summary>
    Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString

        End Get
        Set(ByVal value As String)
            p_ErrorString = value

        End Set
    End Property
    ''' <summary>
    ''' Returns 0 without changing any state; the working fields of FB_Execute are not reset here.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Returns 0 on every path, including after a caught exception, so the outcome is visible only
    ''' through FB_ErrorText and the written outputs.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try

            If FB_Paused = -1 Then
                Return 0
            End If

            ' A slot counts only if it has a non-empty constant or is linked with Anzahl above 15;
            ' other slots are skipped, so gaps are allowed. The first value found becomes the
            ' reference and the default equal output, and every later value is compared against
            ' it. For example, slots giving 5, nothing, 5, 7 set Gleich True at the third slot,
            ' then False at the fourth, and the loop exits.
            ErsterW = False
            For Inx = 1 To 14
                ' Konstante is converted to Integer by implicit conversion, so "12" gives 12. A
                ' non-numeric constant throws, the Catch stores the message, and no output is
                ' written in that call.
                If Not m_IN(Inx).Konstante Is Nothing AndAlso m_IN(Inx).Konstante.Length > 0 Then
                    If Not ErsterW Then
                        ErstWert = m_IN(Inx).Konstante
                        ErsterW = True
                        EqWwert = ErstWert
                    Else
                        NeuWert = m_IN(Inx).Konstante
                        NeuerW = True
                    End If
                ElseIf m_IN(Inx).Anzahl > 15 Then
                    If Not ErsterW Then
                        ' Reading through the VDF property requires the host to have set it; if it
                        ' is Nothing the call throws and execution continues in the Catch.
                        ErstWert = VDF.ReadInt(m_IN(Inx).GR, m_IN(Inx).PV)
                        ErsterW = True
                        EqWwert = ErstWert
                    Else
                        NeuWert = VDF.ReadInt(m_IN(Inx).GR, m_IN(Inx).PV)
                        NeuerW = True
                    End If
                End If
                ' NeuerW is cleared after each comparison, so a slot's value is compared only
                ' once, right after it is read.
                If ErsterW And NeuerW Then
                    NeuerW = False
                    If ErstWert = NeuWert Then
                        Gleich = True
                    Else
                        Gleich = False
                        Exit For
                    End If
                End If
            Next

            ' Output 3 values are prepared only when output slot 3 is linked as an integer. Slot
            ' 15 can override the equal value, which otherwise stays the first input value.
            If m_Out(3).Anzahl > 15 Then
                EingangNr = 15
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    EqWwert = m_IN(EingangNr).Konstante

                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    EqWwert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)

                End If
                EingangNr = 16
                ' The default unequal value always differs from the equal value: a nonzero equal
                ' value gives 0, and an equal value of 0 gives -1. For example, a first input of 5
                ' with slots 15 and 16 empty writes 5 when all inputs match and 0 otherwise.
                If EqWwert <> 0 Then
                    UnEqWwert = 0
                Else
                    UnEqWwert = -1

                End If
                ' Slot 16 overrides that default when it holds a constant or an integer link.
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    UnEqWwert = m_IN(EingangNr).Konstante
                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    UnEqWwert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)

                End If

            End If
            ' Outputs 1 and 2 are written only when linked as single bits (Anzahl = 1). They
            ' receive opposite values in the fifth argument: 1 and 0 when all inputs match, 0 and
            ' 1 otherwise.
            If Gleich Then
                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                End If
                If m_Out(2).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
                ' Output 3 gets EqWwert here or UnEqWwert below, as prepared above, guarded by the
                ' same Anzahl test that guarded the preparation.
                If m_Out(3).Anzahl > 15 Then
                    VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, EqWwert, 0)
                End If
            Else
                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If
                If m_Out(2).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
                If m_Out(3).Anzahl > 15 Then
                    VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, UnEqWwert, 0)
                End If
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Returns 0 without using its arguments; the comparison runs only in the parameterless
    ''' FB_Execute, on the links stored by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"

        End Get
    End Property
    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH. www.vendor.example"
        End Get
    End Property
    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property
    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes of t, takes the square root and converts the result to Integer,
    ''' which rounds to the nearest whole number with ties to even. For "AB", 65 + 66 = 131 and √131
    ''' ≈ 11.45, giving "11". An empty string returns an empty string instead of "0".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then
            Return ""
        End If
        Dim Summe As Integer
        For A = 0 To t.Length - 1
            Summe += Asc(t.Substring(A, 1))

        Next
        Summe = Math.Sqrt(Summe)

        Return Summe.ToString
    End Function
  
    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Every index, including those outside 0 to 15, reports "INT".
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"
                Case 6
                    Return "INT"
                Case 7
                    Return "INT"
                Case 8
                    Return "INT"
                Case 9
                    Return "INT"

                Case 10
                    Return "INT"
                Case 11
                    Return "INT"
                Case 12
                    Return "INT"
                Case 13
                    Return "INT"
                Case 14
                    Return "INT"
                Case 15
                    Return "INT"

                Case Else
                    Return "INT"
            End Select
        End Get

    End Property
    ''' <summary>
    ''' Indexes 0 to 15, the sixteen declared inputs, are reported as optional (1); any other index
    ''' gives 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case 2
                    Return 1
                Case 3
                    Return 1
                Case 4
                    Return 1
                Case 5
                    Return 1
                Case 6
                    Return 1
                Case 7
                    Return 1
                Case 8
                    Return 1
                Case 9
                    Return 1
                Case 10
                    Return 1
                Case 11
                    Return 1
                Case 12
                    Return 1
                Case 13
                    Return 1
                Case 14
                    Return 1
                Case 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get

    End Property

    ''' <summary>
    ''' Index -1 reports the category instead of a parameter. Indexes 0 to 13 give "Value0" to
    ''' "Value13", and 14 and 15 describe the override values that FB_Execute reads from input slots
    ''' 15 and 16.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13
                    Return "Value" & Index
                Case 14
                    Return "Equal out value"
                Case 15
                    Return "Unequal out value"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 1 are the two bit outputs and index 2 is the integer output; FB_Execute writes
    ''' them through output slots 1, 2 and 3.
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get

    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get

            Select Case Index
                Case 0
                    Return "all equal"
                Case 1
                    Return "NOT equal"
                Case 2
                    Return "Value"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case 2
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Stored for the host; FB_Execute does not read it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get

    End Property
    ''' <summary>
    ''' Selects the text of FB_Description: 0 gives the German text, and 1 or any other value gives
    ''' the English one.
    ''' </summary>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "INT - Vergleicher"
                Case 1
                    Return "INT comparing"
                Case Else
                    Return "INT comparing"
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

    ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; the getter and setter share one stored object.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm

        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set

    End Property
    ''' <summary>
    ''' Must be set before FB_Execute whenever an input or output is linked to a variable, because
    ''' every read and write goes through this property.
    ''' </summary>
    Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
