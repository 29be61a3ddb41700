' Implements an RS flip-flop function block for a host that drives it through the IFB interface.
' The host passes input and output point descriptors to FB_Init, assigns the VDF accessor, and
' then calls the parameterless FB_Execute. Each FB_Execute call reads the S and R bits, compares
' them with the current Q and inverted-Q output bits, and writes both outputs only when they
' disagree with the target state, with reset taking priority over set. The remaining members
' report fixed metadata: parameter names and types, category, description text and platform flags.
' Exceptions during execution are caught and kept as text for FB_ErrorText instead of reaching the
' host.
Imports FB_Interfaces.Lannetec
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
    ''' <summary>
    ''' Fixed 256-slot copies of the descriptors passed to FB_Init, indexed 0 to 255; FB_Execute
    ''' reads only slots 1 and 2 of each array.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB RS_Flip_Flop"
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 2


    Private strMessageboxtext As String = ""
    ''' <summary>
    ''' Holds the full text of the last exception caught in FB_Execute; the setter lets the caller
    ''' clear or overwrite it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Last read set and reset bits, kept as fields, so an input whose slot has Anzahl 0 keeps its
    ''' previous value, False at first, across calls.
    ''' </summary>
    Private S As Boolean = False
    Private R As Boolean = False

    ''' <summary>
    ''' Indexed by CategorieType values, so the order of these strings must match the enum order.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Private m_MainForm As Object

    ''' <summary>
    ''' Members up to FB_Jahreswechsel take 0 to 14; FB_Bildwechsel is pinned to 30, so the members
    ''' after it take 31 to 36, ending with FB_LAST = 36.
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

    ''' <summary>
    ''' Its numeric values serve as indexes into Categories, for example logic = 1 selects "logic".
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
        control
        handling_input_ass
    End Enum

#Region "IFB"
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
    ''' Copies each descriptor by index into m_IN and m_Out; arrays longer than 256 elements would
    ''' raise IndexOutOfRangeException because both fields end at index 255. The Bedingung argument
    ''' is not stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        Dim i As Integer
        Dim j As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next
    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Returns the Integer default 0 on every path, including after a caught exception. Expects VDF
    ''' to be assigned already; if it is Nothing, the first ReadBitB call throws and only the error
    ''' text records it.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Function
            ' Input slot 1 supplies S and slot 2 supplies R; a read happens only when that slot's
            ' Anzahl is greater than 0.
            Dim idx As Object = 1
            If m_IN(idx).Anzahl > 0 Then S = VDF.ReadBitB(m_IN(idx).GR, m_IN(idx).PV, m_IN(idx).Offset, 1)
            idx = 2
            If m_IN(idx).Anzahl > 0 Then R = VDF.ReadBitB(m_IN(idx).GR, m_IN(idx).PV, m_IN(idx).Offset, 1)

            ' Set case, S on and R off. The current outputs are read first so that the writes
            ' happen only when Q is 0 or nQ is 1, which avoids rewriting bits that already hold Q
            ' = 1, nQ = 0.
            If S And Not (R) Then
                If m_Out(1).Anzahl > 0 Then Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                If m_Out(2).Anzahl > 0 Then nQ = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
                If Q = 0 Or nQ = 1 Then
                    ' An output is written only when its Anzahl is exactly 1, while the reads
                    ' above accept any positive Anzahl.
                    If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If
            ' Reset case, entered whenever R is on whether or not S is. S = True with R = True
            ' skips the set block above and lands here, giving Q = 0, nQ = 1, so reset dominates.
            If R Then
                If m_Out(1).Anzahl > 0 Then Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                If m_Out(2).Anzahl > 0 Then nQ = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
                If Q = 1 Or nQ = 0 Then
                    If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
            End If
            ' Hold case with neither input on: Q keeps its value, and only an inconsistent pair,
            ' where both outputs are equal, is repaired.
            If Not (S) And Not (R) Then
                If m_Out(1).Anzahl > 0 Then Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                If m_Out(2).Anzahl > 0 Then nQ = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
                ' Both outputs 0 is repaired to the reset state, Q = 0 and nQ = 1.
                If Q = 0 And nQ = 0 Then
                    If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
                ' Both outputs 1 is repaired to the set state, Q = 1 and nQ = 0.
                If Q = 1 And nQ = 1 Then
                    If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If

        Catch ex As Exception
            ' Swallows the exception so the host's cycle continues; the text stays available
            ' through FB_ErrorText until it is overwritten.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Last read output bits, kept between calls and 0 at first; an unconfigured output slot leaves
    ''' its value from the previous cycle in the comparisons.
    ''' </summary>
    Private Q As Integer
    Private nQ As Integer
    ''' <summary>
    ''' Body is empty, so this overload only returns 0 and leaves its ByRef arguments unchanged.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes returned by Asc, takes the square root and rounds it with CInt. For
    ''' example, "AB" gives 65 + 66 = 131, the square root of 131 is about 11.45, and the result is
    ''' "11". An empty string returns "" before the loop.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim ret As Integer
        For i = 0 To t.Length - 1
            ret += Asc(t.Substring(i, 1))
        Next
        ' CInt rounds half to even, so a root of exactly n.5 goes to the nearest even integer.
        ret = CInt(Math.Sqrt(ret))
        Return ret.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Every index, including ones past the two real inputs, reports "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0, 1
                    Return "BIT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            ' Index -1 is answered with the block's category name rather than an input name, here
            ' "logic".
            Select Case Index
                Case -1
                    Return Categories(CategorieType.logic)
                Case 0
                    Return "S"
                Case 1
                    Return "R"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Reports 2 inputs, S and R, while FB_Execute reads them from m_IN slots 1 and 2.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 names the Q output and index 1 the inverted output, which FB_Execute reads from
    ''' m_Out slots 1 and 2.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Q"
                Case 1
                    Return "Q neg."
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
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

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Stored for the host only; FB_Execute does not consult it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 has its own entry, and every other ID falls back to the same text as ID 1.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "RS Flip-Flop"
                Case 1
                    Return "RS flip-flop"
                Case Else
                    Return "RS flip-flop"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form index argument is not used; getter and setter share the single m_MainForm field.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before FB_Execute runs, since every bit read and write goes through this
    ''' accessor.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal value As IVDF)
            m_VDF = value
        End Set
    End Property

    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal value As IVOK)
            m_CALROZO = value
        End Set
    End Property
    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property
#End Region

End Class
