' Implements a function block that keeps only the most recently switched-on bit among sixteen
' input bits set, clearing older ones through the VDF interface. The caller copies parameter
' descriptors in with FB_Init, assigns VDF, then calls the parameterless FB_Execute repeatedly,
' while BitAry and LastActivBit carry state from one call to the next. Each call also publishes
' the number of the last active bit as a byte output and whether any bit is set as a single bit
' output. The remaining members return fixed metadata, parameter types and descriptions, and hold
' settings and interface references assigned from outside.
Option Strict On
Option Explicit On

Imports System
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports System.Diagnostics

Public Class cFB
    Implements IFB

    Private m_VDF As Lannetec.IVDF
    Private m_DEBUG As Lannetec.IDEBUG
    Private m_CALROZO As Lannetec.IVOK
    Private m_VISAMVB As Lannetec.IVISAMVB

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
    ''' Filled by FB_Init from index 0 upward, but FB_Execute reads inputs only from slots 1 to 16
    ''' and outputs only from slots 1 and 2 of m_Out.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB One of 16"
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Holds whether input i was seen set on an earlier pass, at index i - 1, so only indices 0 to
    ''' 15 are used. It persists across calls, so each block needs its own instance.
    ''' </summary>
    Private BitAry(16) As Boolean
    ''' <summary>
    ''' Holds the 1-based number of the input that most recently turned on, or 0 after a pass that
    ''' found no input set.
    ''' </summary>
    Private LastActivBit As Int16

    Dim strMessageboxtext As String = ""

    Private p_ErrorString As String = ""
    ''' <summary>
    ''' FB_Execute stores the text of any exception it catches here; nothing in this class clears
    ''' it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Indexed by CategorieType values, so the order of these strings must match the enum order;
    ''' logic is 1 and yields "logic".
    ''' </summary>
    Private Categories() As String = {"none" _
                                      , "logic" _
                                      , "data_management" _
                                      , "math_functions" _
                                      , "converter" _
                                      , "impulse_signal_gen" _
                                      , "management_ratios" _
                                      , "timer" _
                                      , "control" _
                                      , "handling_input_ass"}

    Public Property FB_Paused() As Integer Implements Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor by position, so neither array may hold more than 256 entries or the
    ''' copy raises IndexOutOfRangeException; Bedingung is ignored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Lannetec.IFB.FB_Init
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Returns 0 on every path, since no return value is ever assigned; failures show up only in
    ''' FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Function
            Dim i As Integer = 0
            Dim x As Int16 = 0
            Dim binActive As Boolean = False
            Dim Wert As Object = 1
            Dim NBit As Int16 = 16

            ' Inputs with Anzahl 0 are skipped entirely, leaving their BitAry entry unchanged.
            ' Inputs are scanned from 1 to 16, so when several turn on in the same pass the
            ' highest-numbered one becomes LastActivBit.
            For i = 1 To NBit
                If m_IN(i).Anzahl > 0 Then
                    ' A set bit whose BitAry entry is already true and which is no longer
                    ' LastActivBit is an older bit, so it gets cleared. Example: bit 3 is on and
                    ' bit 5 turns on; bit 5 becomes LastActivBit in this pass and bit 3 is cleared
                    ' on the next pass. If instead bit 2 turns on while bit 5 is on, bit 2 is
                    ' handled first and bit 5 is cleared in the same pass.
                    If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                        binActive = True
                        If BitAry(i - 1) = True And Not LastActivBit = i Then
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                            BitAry(i - 1) = False
                        Else
                            ' Reached for a newly set bit or for the current last bit, so the byte
                            ' output is rewritten with LastActivBit on every pass in which that
                            ' bit stays on.
                            BitAry(i - 1) = True
                            LastActivBit = CShort(i)
                            ' The byte output is written only when its descriptor reports at least
                            ' 8 elements, with a width of 8 where single-bit writes pass 1.
                            If m_Out(1).Anzahl > 7 Then
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 8, LastActivBit, 0)
                            End If
                        End If

                    Else
                        ' Forgets a bit that was switched off externally and writes 0 to it, so a
                        ' later set of the same bit counts as a fresh activation.
                        If BitAry(i - 1) = True Then
                            BitAry(i - 1) = False
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                        End If
                    End If
                End If
            Next

            ' The active flag is written only when the descriptor in slot 2 has exactly one
            ' element.
            If m_Out(2).Anzahl = 1 Then
                If binActive = True Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If

            ' When no monitored input is set, LastActivBit returns to 0 and the byte output shows
            ' 0, so the next input to turn on is treated as new.
            If binActive = False Then
                LastActivBit = 0
                If m_Out(1).Anzahl > 7 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 8, 0, 0)
                End If

            End If

        Catch ex As Exception
            ' Any exception, including one raised when VDF was never assigned, is caught here and
            ' its full text is kept for FB_ErrorText.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Lannetec.IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.05.03"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes returned by Asc and returns the rounded square root as text.
    ''' Example: "AB" gives 65 + 66 = 131, and the square root of about 11.45 becomes "11". An empty
    ''' string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Lannetec.IFB.FB_CRC
        If t.Length = 0 Then
            Return ""
        Else
            Dim sum As Integer
            Dim i As Integer
            For i = 0 To t.Length - 1
                sum += Asc(t.Substring(i, 1))
            Next
            ' CType rounds to the nearest integer, sending halves to the even neighbour, rather
            ' than truncating.
            sum = CType(Math.Sqrt(sum), Integer)
            Return (sum.ToString)
        End If
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Type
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
    ''' Indices 0 to 15 report 1 and every other index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the block's category name instead of a parameter text. Indices 0 to 15
    ''' return 1-based labels, so index 0 gives "Bit no.1" and index 15 gives "Bit no.16".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Description
        Get
            Dim strBit As Integer
            Select Case Index
                Case -1
                    Return "" & Categories(CategorieType.logic)
                Case 0 To 15
                    strBit = Index + 1
                    Return "Bit no." & strBit.ToString
                Case Else
                    Return ""
            End Select


        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index 0 describes the byte that FB_Execute writes through m_Out(1), and index 1 the bit it
    ''' writes through m_Out(2).
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Description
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

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.OUT_Parameter_Optional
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

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Members count up from 0 to FB_Jahreswechsel at 14; FB_Bildwechsel is set to 30, so the
    ''' members after it are 31 to 35.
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


    Public Property FB_Condition() As Integer Implements Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 returns German text, and any other value falls back to the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Nur zuletzt aktiviertes Bit an"
                Case 1
                    Return "Only last activated bit on"
                Case Else
                    Return "Only last activated bit on"
            End Select

        End Get
    End Property


    Public Property FB_Name() As String Implements Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value

        End Set
    End Property

    Public Property FB_NR() As Integer Implements Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Private m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before FB_Execute runs, because every read and write of the block's bits
    ''' goes through this reference.
    ''' </summary>
    Public Property VDF() As Lannetec.IVDF Implements Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get

        Set(ByVal Value As Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As Lannetec.IVOK Implements Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As Lannetec.IDEBUG Implements Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As Lannetec.IVISAMVB Implements Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
