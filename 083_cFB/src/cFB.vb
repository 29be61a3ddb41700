' Keeps at most one of up to sixteen bit inputs set and mirrors its number in a number output, in
' both directions, as a function block behind the IFB interface. FB_Execute needs FB_Init to have
' copied in the parameter descriptors and VDF to be assigned, because every read and write goes
' through VDF. BitAry, LastActivBit and LastNumber carry the state from one cycle to the next. A
' newly set input becomes the active one and the older one is cleared on the following cycle,
' while a number written into the number output from outside sets the matching input and clears
' the rest. The other members return fixed metadata and the parameter types and descriptions.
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
    ''' Descriptor slots filled by FB_Init; FB_Execute reads inputs from slots 1 to 16 and outputs
    ''' from slot 1 (number) and slot 2 (active flag), so slot 0 of each array is not read there.
    ''' </summary>
    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB One of 16 bi.dir."
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 2
    ''' <summary>
    ''' Holds, for input i at index i-1, whether it was seen set in an earlier cycle; only elements
    ''' 0 to 15 are used.
    ''' </summary>
    Dim BitAry(16) As Boolean
    ''' <summary>
    ''' Number of the input currently treated as the active one, 0 when none is.
    ''' </summary>
    Dim LastActivBit As Int16
    ''' <summary>
    ''' Value last read back from the number output; comparing it with LastActivBit tells an outside
    ''' change of the number from one made here.
    ''' </summary>
    Dim LastNumber As Int16
    Dim strMessageboxtext As String = ""

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' Categories lists its names in the same order as this enum, so an enum value indexes its
    ''' name.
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
    Private ReadOnly Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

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
        ''' Numbering restarts at 30 here, so the following members count on from 31.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    Private m_MainForm As Object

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
    ''' Copies each descriptor by position into the 256-slot arrays; an array with more than 256
    ''' entries throws IndexOutOfRangeException.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, Bedingung As Integer) Implements IFB.FB_Init

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub
    Public Sub FB_Close() Implements IFB.FB_Close


    End Sub
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs one cycle; each access uses the group, PV, offset and width from a descriptor, an input
    ''' slot with Anzahl 0 is skipped, and the number output is touched only when its Anzahl is
    ''' above 2.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            If FB_Paused = True Then Exit Function

            Dim a As Integer = 0
            Dim i As Int16 = 0
            Dim OneBitActive As Boolean = False
            Dim BitTransition As Boolean = False
            Dim Out As Object
            Dim Anzahl As Integer
            Out = 1

            'number of outputs
            Anzahl = 16


            ' check number of pressed Button (IN-Bit is active)
            For i = 1 To Anzahl
                If m_IN(i).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                        OneBitActive = True
                        ' Not applies to the whole comparison, so this means an input still set
                        ' while a different input is active; that older input is cleared. Example:
                        ' input 3 active, user sets input 5; that cycle input 3 passes unchanged
                        ' and input 5 becomes active with 5 written out; next cycle input 3 meets
                        ' this test because LastActivBit is 5 and is written to 0.
                        If BitAry(i - 1) And Not LastActivBit = i Then
                            ' Button is released, OUT is deactivated 
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                            BitAry(i - 1) = False
                            BitTransition = True
                        Else
                            ' Reached by a newly set input or by the active input staying set;
                            ' either way it becomes LastActivBit.
                            BitAry(i - 1) = True
                            LastActivBit = i
                            ' The number is written only when the last read-back value differs
                            ' from it.
                            If Not LastNumber = LastActivBit Then
                                If m_Out(1).Anzahl > 2 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, m_Out(1).Anzahl, LastActivBit, 0)
                            End If
                        End If
                    Else
                        ' Input went from set to cleared: it is forgotten and a transition is
                        ' flagged, which skips the read-back of the number output later in this
                        ' cycle.
                        If BitAry(i - 1) Then
                            BitAry(i - 1) = False
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                            BitTransition = True
                        End If
                    End If
                End If
            Next
            ' The active flag is driven only when its output is one bit wide; it is 1 while any
            ' configured input is set.
            If m_Out(2).Anzahl = 1 Then
                If OneBitActive Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If
            ' The last set input was released this cycle, so the state returns to none and 0 is
            ' written to the number output.
            If Not OneBitActive And BitTransition Then
                LastActivBit = 0
                If m_Out(1).Anzahl > 2 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, m_Out(1).Anzahl, 0, 0)
            End If

            ' check number in the number Output

            If Not BitTransition Then
                If m_Out(1).Anzahl > 2 Then
                    LastNumber = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, m_Out(1).Anzahl)
                    ' A differing value means the number was changed from outside: the matching
                    ' input is set, all others are cleared and the value becomes the active one.
                    ' E.g. reading 7 sets input 7 and clears 1 to 6 and 8 to 16; a value above 16
                    ' matches no input, so every configured input is cleared.
                    If Not LastNumber = LastActivBit Then
                        For i = 1 To Anzahl
                            If LastNumber = i Then
                                If m_IN(i).Anzahl > 0 Then VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 1, 0)
                                BitAry(i - 1) = True
                            Else
                                If m_IN(i).Anzahl > 0 Then VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                                BitAry(i - 1) = False
                            End If
                        Next
                        LastActivBit = LastNumber
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception ends the cycle early and its text is kept for FB_ErrorText; the
            ' function result stays 0 on every path.
            p_ErrorString = ex.ToString
        End Try
    End Function
    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function


    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor

        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2016.05.02"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the Asc code of each character and returns the square root rounded by CInt as text;
    ''' e.g. "AB" gives 65+66=131, root about 11.45, result "11". An empty string returns an empty
    ''' string.
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim k As Integer = 0
        For i = 0 To t.Length - 1
            k = k + Asc(t.Substring(i, 1))
        Next
        k = CInt(Math.Sqrt(k))
        Return k.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indexes 0 to 15 are reported optional; any other index returns Nothing, which is 0 for an
    ''' Integer.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index -1 yields the category name "logic"; indexes 0 to 15 are numbered from 1 and
    ''' correspond to m_IN slots 1 to 16 in FB_Execute.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.logic)
                Case 0 To 15
                    Return "Bit no." & (Index + 1).ToString
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Index 0 is the number output, read as m_Out(1) in FB_Execute, and index 1 the single active
    ''' bit, m_Out(2).
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Bit No."
                Case 1
                    Return "Bit active"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
    Public Property FB_Condition As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(Value As Integer)
            m_Condition = Value
        End Set
    End Property
    Public ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get

            Return -1
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ''' <summary>
    ''' Language 0 gives the German text; every other ID falls back to the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Nur zuletzt aktiviertes Bit, bidirektional"
                Case 1
                    Return "Only last activated bit on, bidirectional"
                Case Else
                    Return "Only last activated bit on, bidirectional"
            End Select

        End Get
    End Property


    Public Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(Value As String)
            m_Name = Value
        End Set

    End Property


    Public Property FB_NR As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    Public ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get

    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(value As Object)
            m_MainForm = value
        End Set
    End Property

    'Property
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property


End Class
