' Implements a function block that looks up a numbered FText through the CALROZO service and
' copies it into process variables through the VDF service. The host sets the VDF and CALROZO
' services and passes the input and output parameter structures through FB_Init. It then calls the
' parameterless FB_Execute, which adds an offset to a text number and, when the sum lies in 1 to
' 4095, writes the trimmed text, a fixed integer and two status bits. Exceptions raised during
' execution are kept as text in FB_ErrorText and are not rethrown. The remaining properties
' describe each parameter index and report fixed capability values.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' The order of these members must match the Categories array, because IN_Parameter_Description
    ''' uses an enum value as the array index: data_management is 2, and Categories(2) is
    ''' "data_management".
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
        controlling
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Members are numbered 0 through 14 in a row. FB_Bildwechsel then jumps to 30, and the members
    ''' after it continue from 31 up to FB_LAST at 36.
    ''' </summary>
    Private Enum Conditions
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

    ''' <summary>
    ''' Each array holds up to 256 parameter structures, at indices 0 to 255. FB_Init fills them
    ''' from the host arrays, and FB_Execute reads them by fixed index.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB FText for recipe"

    ''' <summary>
    ''' These counts are reported through IN_Parameter_Length and Out_Parameter_Length. They match
    ''' the two input and four output entries that the per-index properties describe.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 4

    Dim m_min As Integer
    Dim m_max As Integer

    Dim strMessageboxtext As String = ""

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for FB_ErrorText. It stays empty until FB_Execute catches an exception.
    ''' </summary>
    Dim p_ErrorString As String = ""

    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Dim m_MainForm As Object

    Public Sub New()

    End Sub

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each element of IN_P and Out_P to the same index of m_IN and m_Out. Entries beyond
    ''' the length of the given arrays keep their earlier contents. An array with more than 256
    ''' elements throws IndexOutOfRangeException here, because this method has no handler.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    ''' <summary>
    ''' Shows strMessageboxtext with an OK button and an information icon, so that field must be set
    ''' before the call.
    ''' </summary>
    Private Sub ShowMSG_Info()

        Dim style = MsgBoxStyle.OkOnly Or MsgBoxStyle.Information
        Dim response = MsgBox(strMessageboxtext, style)

    End Sub
    ''' <summary>
    ''' Same as ShowMSG_Info, but with the critical icon.
    ''' </summary>
    Private Sub ShowMSG_Error()

        Dim style = MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical
        Dim response = MsgBox(strMessageboxtext, style)

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset


    End Function


    ''' <summary>
    ''' Needs FB_Init and the VDF and CALROZO properties to have been set first. If either service
    ''' is missing, the call fails inside the Try and the error text lands in p_ErrorString.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Try
            ' Execution stops at once when FB_Paused reads -1.
            If FB_Paused = -1 Then Exit Function

            Dim flText As String
            Dim i As Integer

            Dim Offset As Integer
            ' Input 1 supplies the offset. A non-empty Konstante string is converted implicitly to
            ' Integer; otherwise, when Anzahl exceeds 15, the value is read from VDF. With
            ' neither, the method returns without writing any output. A non-numeric constant
            ' throws and is caught below.
            i = 1
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                Offset = m_IN(i).Konstante
            ElseIf m_IN(i).Anzahl > 15 Then
                Offset = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            Else
                Exit Function
            End If

            ' Input 2 supplies the text number, resolved by the same constant-or-VDF rule and with
            ' the same early exit.
            i = 2
            Dim FDE_Nr As Integer
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                FDE_Nr = m_IN(i).Konstante
            ElseIf m_IN(i).Anzahl > 15 Then
                FDE_Nr = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            Else
                Exit Function
            End If

            ' And evaluates both comparisons, and the accepted sum runs from 1 to 4095. For
            ' example, Offset 100 and FDE_Nr 5 read FText 105. A sum of 0 or 4096 skips every
            ' output.
            If FDE_Nr + Offset > 0 And FDE_Nr + Offset < 4096 Then

                flText = CALROZO.ReadFText(FDE_Nr + Offset)
                ' Spaces are stripped from both ends, and the result is capped at 20 characters.
                ' For example, "  Recipe A  " becomes "Recipe A", and a 25-character text keeps
                ' only its first 20.
                flText = RTrim(LTrim(flText))
                If Len(flText) > 20 Then
                    flText = Left$(flText, 20)
                End If
                'outTEXT:
                i = 1
                ' The text output is written only when Anzahl is at least 160. The 20 spaces go
                ' first to the same location, matching the 20-character cap on flText.
                If m_Out(i).Anzahl >= 160 Then
                    VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, Space(20), 0)
                    VDF.WriteASCII(m_Out(i).GR, m_Out(i).PV, flText, 0)
                End If
                'outLA:
                i = 2
                If m_Out(i).Anzahl > 15 Then
                    ' The LA output receives the constant 19521 whenever its Anzahl exceeds 15.
                    ' The constant does not depend on the text that was read.
                    VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, 19521, 0)
                End If
                'output done
                i = 3
                ' The done bit is set to 1 at the bit position given by the structure's Offset,
                ' and only when Anzahl is exactly 1.
                If m_Out(i).Anzahl = 1 Then VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 1, 0)
                'output done neg
                i = 4
                ' The done neg bit is written as 0 under the same Anzahl = 1 rule, so it always
                ' carries the inverse of the done bit.
                If m_Out(i).Anzahl = 1 Then VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
            End If
        Catch ex As Exception
            ' The full exception text, including the stack trace, replaces any earlier error
            ' string. Outputs written before the failure stay written.
            p_ErrorString = ex.ToString
        End Try

    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get

    End Property

    ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
        End Get

    End Property


    'Ver 1.0.0.0 Initial Version 
    'Ver 1.0.0.1 Delete Messagebox 
    'Ver 1.0.0.2 Rename show
    'Ver 1.0.0.3 the FB does not check if the FText is available We can pass every value 
    ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get

    End Property

    ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get

    End Property

    ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get

    End Property

    ''' <summary>
    ''' Sums the character codes from Asc and returns the rounded square root as text. For example,
    ''' "AB" gives 65 + 66 = 131, whose root of about 11.45 becomes "11". An empty string returns ""
    ''' without any computation.
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim crc As Integer
        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))

        Next
        ' Assigning the Double from Math.Sqrt to an Integer rounds to the nearest whole number,
        ' with ties going to the even number.
        crc = Math.Sqrt(crc)
        Return crc.ToString()
    End Function

    ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get

    End Property


    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Indices 0 and 1 are INT, and every other index, including negative ones, reports
            ' BIT.
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get

    End Property

    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional

        Get

            ' Only index 0 returns 2; every other index returns 0.
            Select Case Index

                Case 0
                    Return 2
                Case 1
                    Return 0

                Case Else
                    Return 0

            End Select

        End Get

    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description

        Get
            ' Index -1 returns the category name rather than a parameter name. Indices 0 and 1
            ' name the two inputs, and any other index returns an empty string.
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "FText No."
                Case 1
                    Return "Offset"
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

    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.OUT_Parameter_Type

        Get
            ' Index 0 is the text output, index 1 the integer, and indices 2 and 3 the two status
            ' bits. Any other index falls back to INT.
            Select Case Index
                Case 0
                    Return "STRING"
                Case 1
                    Return "INT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "BIT"
                Case Else
                    Return "INT"
            End Select
        End Get

    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.OUT_Parameter_Description

        Get
            Select Case Index
                Case 0
                    Return "Text"
                Case 1
                    Return "LA"
                Case 2
                    Return "done"
                Case 3
                    Return "done neg."
                Case Else
                    Return ""
            End Select
        End Get

    End Property


    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional

        Get
            ' As with the inputs, only index 0 returns 2.
            Select Case Index

                Case 0
                    Return 2
                Case 1, 2, 3
                    Return 0
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.OUT_Parameter_Length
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
            ' Always reports -1, whatever FB_Condition holds.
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
            ' Language 0 selects the German text, and every other ID, including 1, gets the
            ' English one.
            Select Case m_LanguageID
                Case 0
                    Return "FText als Rezeptname"
                Case 1
                    Return "FText for recipe name"

                Case Else
                    Return "FText for recipe name"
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

    Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get

        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set

    End Property

    ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get

    End Property

    ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get

    End Property
    ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get

    End Property

    ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' The Form argument is ignored. Every index reads and writes the single m_MainForm value.
    ''' </summary>
    Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get

        Set(value As Object)
            m_MainForm = value
        End Set
    End Property

    ''' <summary>
    ''' The VDF, CALROZO, DEBUG and VISAMVB services are injected by the host through these setters
    ''' and stored as they are given. FB_Execute uses only VDF and CALROZO.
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
