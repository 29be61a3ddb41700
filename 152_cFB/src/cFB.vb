' Implements a function block that adds one integer to an array held in the VDF store and writes
' that array's average to an output. The host hands over the input and output descriptors through
' FB_Init. It assigns VDF and then calls the parameterless FB_Execute, which reads only what
' FB_Init stored. Each run takes the value either from a constant text or from VDF. It passes the
' value to VDF.FifoArray and, if the output slot qualifies, writes VDF.AverageArray back through
' VDF.WriteInt. The remaining members report fixed metadata, such as parameter types,
' descriptions, a category and a description chosen by language.
Imports FB_Interfaces.Lannetec

Public Class cFB : Implements IFB

    ''' <summary>
    ''' FB_Execute calls ReadInt, FifoArray, AverageArray and WriteInt on this field. If it is still
    ''' Nothing when one of those calls is reached, the resulting exception is caught there and only
    ''' its text is kept.
    ''' </summary>
    Private m_VDF As IVDF
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Private m_CALROZO As IVOK
    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(value As IVOK)
            m_CALROZO = value
        End Set
    End Property

    Private m_DEBUG As IDEBUG
    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Private m_VISAMVB As IVISAMVB
    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1000 and is only read or changed through FB_Timeout.
    ''' </summary>
    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String

    Dim m_BinNochDran As Boolean 'sollte noch hier sein
    Dim Helper As Boolean 'sollte noch hier sein

    Dim m_LanguageID As Integer
    Dim m_Condition As Integer 'Bedingung

    Dim m_FB_RunningTime As Long
    Dim m_FB_NR As Integer
    'wird für die eigenen Eigenschaften benötigt

    Dim m_IN(255) As IFB.PV_Struct
    ''' <summary>
    ''' Both arrays have 256 slots, because VB array bounds are inclusive (0 to 255). FB_Init fills
    ''' them, and FB_Execute reads slots 1 and 2 of m_IN and slot 1 of m_Out.
    ''' </summary>
    Dim m_Out(255) As IFB.PV_Struct

    ''' <summary>
    ''' Returned by FB_Name until the host assigns another name.
    ''' </summary>
    Dim m_Name As String = "CALLARO FB FiFo_Ay_INT"
    ''' <summary>
    ''' These counts must match the Select cases below: inputs 0 and 1 for the IN_Parameter
    ''' properties, output 0 for the OUT_Parameter properties.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 2
    Dim m_Out_Parameter_Length As Integer = 1


    'Eigene Variabelen
    Dim m_min As Integer
    Dim m_max As Integer

    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""

    ''' <summary>
    ''' Keep this order the same as CategorieType, because the enum value is used as the index. For
    ''' example, data_management = 3 picks "data_management", and inserting an entry into only one
    ''' of the two would shift every later lookup.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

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
    ''' Values 0 to 14 run consecutively; the last group jumps explicitly to 30 through 36.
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
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum

    ''' <summary>
    ''' Holds the full ex.ToString() text from the last exception in FB_Execute. A successful run
    ''' does not clear it, so it stays until overwritten.
    ''' </summary>
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property


    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Must run before FB_Execute, which reads only m_IN and m_Out. Entries past the passed arrays
    ''' keep whatever an earlier call stored there.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        ' Either array may have at most 256 entries; a longer one raises IndexOutOfRangeException
        ' on index 256. Passing Nothing raises a NullReferenceException here.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)

        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)

        Next
    End Sub

    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, vbInformation)
    End Sub

    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, vbCritical)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Every path yields 0, including the early exits and the catch, so callers learn of a failure
    ''' only through FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If (FB_Paused = -1) Then
                Return 0 'nix machen
            End If


            Dim p As Integer = 1
            Dim r As Integer
            ' A non-empty constant text takes priority over VDF. For example, Konstante "42" gives
            ' r = 42, while a non-numeric text makes CInt throw and the run ends in the catch.
            If Not m_IN(p).Konstante Is Nothing AndAlso m_IN(p).Konstante.Length > 0 Then
                r = CInt(m_IN(p).Konstante)
            ElseIf m_IN(p).Anzahl > 15 Then
                r = VDF.ReadInt(m_IN(p).GR, m_IN(p).PV)
            Else
                Return 0 'nix machen
            End If

            ' The array descriptor in slot 2 needs an Anzahl of at least 32. Below that, neither
            ' the FIFO call nor the averaging happens, although r was already read.
            If m_IN(2).Anzahl < 32 Then
                Return 0
            End If

            ' schieb den wert nach unten
            VDF.FifoArray(m_IN(2).GR, m_IN(2).PV, r, 0)

            p = 1 'wieder der mittelwert in VDF zurücksichern.

            ' The average is written only when output slot 1 has an Anzahl above 15. Otherwise the
            ' FIFO step has still run, but no output is updated.
            If m_Out(p).Anzahl > 15 Then
                r = VDF.AverageArray(m_IN(2).GR, m_IN(2).PV)
                VDF.WriteInt(m_Out(p).GR, m_Out(p).PV, r, 0)
            End If
        Catch ex As Exception
            ' Swallowing the exception keeps the host running. The text replaces any earlier one.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Beispiel GmbH, www.beispiel.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property


    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes and returns the rounded square root as text. For example, "AB"
    ''' gives 65 + 66 = 131, whose square root is about 11.45, so the result is "11". An empty
    ''' string returns "" before the loop.
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim s As Integer
        For i = 0 To t.Length - 1
            s = s + Asc(t.Substring(i, 1))
        Next
        ' CInt rounds to the nearest integer, and halves go to the even neighbour.
        s = CInt(Math.Sqrt(s))
        'Eigener CRC

        Return s.ToString()

    End Function


    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Index 0 is the scalar value and index 1 the array. Any other index falls through to
            ' "BIT".
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT-Array"

                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 is not a parameter; it yields the block's category name,
                ' "data_management" here.
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "value"
                Case 1
                    Return "Array"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property


    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Type

        Get
            Select Case Index

                Case 0
                    Return "INT"
                Case Else
                    Return "INT"

            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Description
        Get

            Select Case Index

                Case 0
                    Return "average"
                Case Else
                    Return ""

            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index

                Case 0
                    Return 0

                Case Else
                    Return 0

            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' 0 gives the German text; 1 and every other ID give English. For example, ID 2
            ' returns "value to FiFo array".
            Select Case m_LanguageID
                Case 0
                    Return "Wert nach FiFo Array"
                Case 1
                    Return "value to FiFo array"

                Case Else
                    Return "value to FiFo array"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property


    ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object

    ''' <summary>
    ''' The Form argument selects nothing, so every get and set shares the single m_MainForm value.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(value As Object)
            m_MainForm = value
        End Set
    End Property

End Class
