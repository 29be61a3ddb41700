' Implements a function block that acts as an exclusive selector over eight input bits and copies
' the value paired with the chosen bit to an integer output. The caller must set VDF and call
' FB_Init before FB_Execute. FB_Init copies the parameter structs into m_IN and m_Out. Each
' FB_Execute cycle then reads and writes process values through VDF, using BitAry and LastActivBit
' to remember across calls which bit currently owns the output. The remaining properties report
' metadata that matches this layout: 16 optional inputs (eight BIT, eight INT) and two optional
' outputs (INT value, BIT flag).
Option Strict Off
Option Explicit On
Imports FB_Interfaces.Lannetec
Imports FB_Interfaces
Imports System.Math
Imports System.Threading
Imports System.IO.Ports

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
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
    ''' Each array has 256 slots, filled by position in FB_Init. FB_Execute reads bit inputs from
    ''' m_IN slots 1 to 8 and value inputs from slots 9 to 16. It uses m_Out slot 1 for the value
    ''' and slot 2 for the active flag.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Bits_to_Value"
    ''' <summary>
    ''' The 16 inputs are the eight BIT and eight INT entries reported by IN_Parameter_Type; the 2
    ''' outputs are the INT value and the BIT flag.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 2
    ''' <summary>
    ''' Element n-1 is True while bit input n has been accepted as active in an earlier cycle; only
    ''' elements 0 to 7 are used. The flags persist between FB_Execute calls.
    ''' </summary>
    Dim BitAry(16) As Boolean
    ''' <summary>
    ''' Number (1 to 8) of the bit whose value currently drives output slot 1, or 0 when no bit is
    ''' active.
    ''' </summary>
    Dim LastActivBit As Int16
    Dim strMessageboxtext As String = ""
    ''' <summary>
    ''' Receives the full exception text from FB_Execute; the shown code never clears it, so it
    ''' keeps the last error after later good cycles.
    ''' </summary>
    Dim p_ErrorString As String = "" 'Fehlermeldung nach neuem  SDK 11/2015
    Public Property FB_ErrorText As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    ''' <summary>
    ''' The entries are in the same order as CategorieType, so an enum value can index the array
    ''' directly, as IN_Parameter_Description(-1) does.
    ''' </summary>
    Dim Categories() As String = {"none",
                          "logic",
                          "data_management",
                          "math_functions",
                          "converter",
                          "impulse_signal_gen",
                          "management_ratios",
                          "timer",
                          "control",
                          "handling_input_ass"}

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
    Private m_MainForm As Object '#LOK#
    ''' <summary>
    ''' Members number implicitly from 0 to 14. FB_Bildwechsel is fixed at 30, so the members after
    ''' it continue at 31 through FB_LAST = 36.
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
    ''' The getter has no body and returns Integer's default 0; the setter keeps nothing.
    ''' </summary>
    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the structs position by position. IN_P and Out_P must each have at most 256 elements,
    ''' or the copy throws IndexOutOfRangeException. Slots beyond the passed arrays keep their
    ''' previous contents.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim I As Integer
        For I = 0 To IN_P.Length - 1
            m_IN(I) = IN_P(I)
        Next I
        For I = 0 To Out_P.Length - 1
            m_Out(I) = Out_P(I)
        Next I
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Runs one cycle: scans bits 1 to 8, keeps only the most recently set bit active, writes its
    ''' paired value to output 1, then updates the active flag on output 2. Returns 0 in every path,
    ''' including after a caught exception.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ';MOD #BEGIN 20140821
        Dim t_ACT_PV As Object
        Dim t_KNZ_PV As Short
        Dim t_Index As Short
        Dim t_Bitnummer As Int16
        Dim t_Anzahl As Short
        Dim t_BitbereitsOK As Boolean
        Try
            If FB_Paused = -1 Then Exit Function ':DPN #BEENDEN/1409031600

            ':REM Ihr Programmcode ...
            t_Index = 0
            t_KNZ_PV = 0
            t_BitbereitsOK = False
            t_ACT_PV = 1
            ':REM Loop all selected signals

            t_Anzahl = 8 ':REM Anzahl Bits, die zusammengefasst werden.
            ' Scan order decides when an older bit is cleared. Example: bit 5 is active and bit 2
            ' gets set. In the same pass bit 2 becomes LastActivBit, and bit 5, still flagged, is
            ' cleared. If instead bit 2 is active and bit 5 gets set, bit 5 wins this pass and bit
            ' 2 is cleared on the next cycle.
            For t_Bitnummer = 1 To t_Anzahl
                ' An input with Anzahl 0 is treated as unconnected and skipped, leaving its BitAry
                ' flag untouched.
                If m_IN(t_Bitnummer).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(t_Bitnummer).GR, m_IN(t_Bitnummer).PV, m_IN(t_Bitnummer).Offset, 1) = 1 Then
                        ' Set for any bit read as 1, including a bit that is being cleared in this
                        ' pass, so the active flag reports whether any input was seen set.
                        t_BitbereitsOK = True
                        ' A bit that was accepted earlier but is no longer LastActivBit has been
                        ' superseded by a newer one, so it is written back as 0 in the process
                        ' image and forgotten.
                        If BitAry(t_Bitnummer - 1) And LastActivBit <> t_Bitnummer Then
                            VDF.WriteBitB(m_IN(t_Bitnummer).GR, m_IN(t_Bitnummer).PV, m_IN(t_Bitnummer).Offset, 1, 0, 0)
                            BitAry(t_Bitnummer - 1) = False
                        Else
                            ' Reached for a newly set bit and for the bit that is already
                            ' LastActivBit. Its value is rewritten every cycle, so changes to the
                            ' paired value input reach the output while the bit stays set.
                            BitAry(t_Bitnummer - 1) = True
                            LastActivBit = t_Bitnummer
                            ' Bit n pairs with value slot n+8; for example, bit 3 reads its value
                            ' from m_IN(11).
                            Dim ValueIndex As Int16 = (LastActivBit + 8)

                            Dim Value As Int32 = 0
                            ' The output is written only when output slot 1 is configured with
                            ' Anzahl above 15.
                            If m_Out(1).Anzahl > 15 Then 'Wenn 16-Bit Wert auf output steht...
                                If Not m_IN(ValueIndex).Konstante Is Nothing AndAlso m_IN(ValueIndex).Konstante.Length > 0 Then 'Wert kann auch Konstante sein!
                                    ' With Option Strict Off, CInt converts the constant string. A
                                    ' non-numeric constant throws, and the Catch below records it.
                                    Value = CInt(m_IN(ValueIndex).Konstante)
                                Else
                                    ' If the value input is neither a constant nor at least 16
                                    ' wide, Value stays 0 and 0 is written to the output.
                                    If m_IN(ValueIndex).Anzahl > 15 Then
                                        Value = VDF.ReadInt(m_IN(ValueIndex).GR, m_IN(ValueIndex).PV) 're_setze Ausgangswert auf wert, der im PV vorhanden ist.
                                    End If
                                End If
                                VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Value, 0) 'Übernimm Wert in Ausgang des FB
                            End If

                        End If

                    ElseIf BitAry(t_Bitnummer - 1) Then
                        BitAry(t_Bitnummer - 1) = False
                        VDF.WriteBitB(m_IN(t_Bitnummer).GR, m_IN(t_Bitnummer).PV, m_IN(t_Bitnummer).Offset, 1, 0, 0)

                    End If
                End If

            Next
            ':REM Ergebnis in die PVs schreiben

            If m_Out(2).Anzahl = 1 Then 'Bit für aktives bit setzen.
                ' Writes 1 to output slot 2 if any input bit read as set this cycle, otherwise 0;
                ' this happens only when the slot has Anzahl 1.
                If t_BitbereitsOK Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If
            ' When no bit was set this cycle, LastActivBit returns to 0 and the output value is
            ' zeroed once. The LastActivBit <> 0 test stops 0 from being rewritten on every idle
            ' cycle.
            If t_BitbereitsOK = False AndAlso LastActivBit <> 0 Then
                LastActivBit = 0
                If m_Out(1).Anzahl > 15 Then 'Wenn 16-Bit Wert auf output steht...
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, 0, 0)
                End If
            End If
        Catch ex As Exception
            ' Changes already made to BitAry, LastActivBit and the process values before the
            ' exception remain in place.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Example Vendor"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.08.12"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes and returns the square root as text. For example, "AB" gives 65 +
    ''' 66 = 131, and Sqrt gives about 11.45, which is stored as 11 and returned as "11". An empty
    ''' string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim H As Integer
        Dim s As Integer
        If t.Length = 0 Then Return ""
        For s = 0 To t.Length - 1
            H = H + Asc(t.Substring(s, 1))
        Next s
        ' Assigning the Double to an Integer under Option Strict Off rounds to the nearest whole
        ' number, with ties going to the even number.
        H = Sqrt(H)
        Return H.ToString
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 7 are BIT and 8 to 15 are INT; any other index also reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7 : Return "BIT"
                Case 8, 9, 10, 11, 12, 13, 14, 15 : Return "INT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' All 16 inputs are reported as optional, which matches FB_Execute testing Anzahl before it
    ''' uses each slot.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15 : Return 1
                Case Else : Return 0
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

    ''' <summary>
    ''' Index -1 returns the block's category text. Otherwise the labels number from 1; for example,
    ''' Index 9 gives "Value no.2".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get ':FOR #de END 
            Select Case Index
                Case -1 : Return Categories(CategorieType.converter)
                Case 0 To 7 : Return "Bit no." + (Index + 1).ToString
                Case 8 To 15 : Return "Value no." + (Index - 7).ToString
                Case Else : Return ""
            End Select ':NEXT END
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the INT value, which FB_Execute writes to m_Out(1). Index 1 is the BIT flag,
    ''' which it writes to m_Out(2).
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "INT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get ':FOR #de END
            Select Case Index
                Case 0 : Return "Value"
                Case 1 : Return "Bit active"
                Case Else : Return ""
            End Select ':NEXT END
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case Else : Return 0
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
            ' Language 0 returns the German text; every other ID returns English.
            Select Case m_LanguageID ':FOR #sp END
                Case 0 : Return "Setzt einen Wert für ein Bit"
                Case 1 : Return "Set value for a bit" ' EN'
                Case Else : Return "Set value for a bit"
            End Select ':NEXT END
        End Get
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
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Every process value read and write in FB_Execute goes through this object. If it is Nothing
    ''' at execution time, the resulting exception is caught and stored in FB_ErrorText.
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
