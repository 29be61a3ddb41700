' Decodes a numeric value into sixteen mutually exclusive output bits and, in the other direction,
' encodes whichever output bit was switched on back into that value, so that the bits behave like
' a bank of radio buttons kept in step with one number. The host passes the parameter descriptors
' in through FB_Init and an IVDF through the VDF property, then calls the parameterless FB_Execute
' repeatedly, and every call reads and writes process values through VDF. BitAry, LastActivBit and
' LastNumber carry state from one call to the next, so each instance must serve exactly one block.
' The remaining members describe the block's parameters and metadata to the host.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "local variables FB-Interface"
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    Dim m_LanguageID As Integer
    Dim m_Condition As Integer
    Dim m_FB_RunningTime As Long
    Dim m_FB_NR As Integer
    ''' <summary>
    ''' Copies of the host's parameter descriptors, filled by FB_Init; FB_Execute uses only m_IN(1)
    ''' as the value and m_Out(1) to m_Out(16) as the bits.
    ''' </summary>
    Dim m_IN(255) As IFB.PV_Struct
    Dim m_Out(255) As IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB Value_to_Bits"
    Dim m_IN_Parameter_Length As Integer = 1
    Dim m_Out_Parameter_Length As Integer = 16
    ''' <summary>
    ''' Entry ix-1 remembers whether output ix was on in an earlier cycle; entry 16 is never
    ''' touched.
    ''' </summary>
    Dim BitAry(16) As Boolean
    ''' <summary>
    ''' Number of the output that currently owns the value, or 0 when none does; LastNumber holds
    ''' the value last read from m_IN(1). Both persist between FB_Execute calls.
    ''' </summary>
    Dim LastActivBit As Int16
    Dim LastNumber As Int16
    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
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
    ''' <summary>
    ''' Indexed by CategorieType values, so its order must match the enum member by member.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter",
        "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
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
        ''' The members after this one continue at 31, 32 and so on.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    ''' <summary>
    ''' Set by FB_Execute's exception handler to the full exception text; FB_Execute does not clear
    ''' it, so a later successful run leaves the old text in place.
    ''' </summary>
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Private m_MainForm As Object
#End Region

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(Value As Integer)
        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Copies the descriptors index by index into fixed 256-element arrays, so an array longer than
    ''' 256 entries throws IndexOutOfRangeException. Entries beyond the lengths passed in keep their
    ''' previous contents.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        For x = 0 To IN_P.Length - 1
            m_IN(x) = IN_P(x)
        Next
        For x = 0 To Out_P.Length - 1
            m_Out(x) = Out_P(x)
        Next
    End Sub
    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
    End Function
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        ' Any exception, such as one caused by an unassigned VDF, is caught and its text stored
        ' for FB_ErrorText; no return value is assigned, so the function yields 0.
        Try

            If FB_Paused = -1 Then
                Exit Try
            End If

            Dim outcount As Integer = 0
            Dim CurrentActivBit As Int16 = 0
            Dim AnyrowActiv As Boolean = False
            Dim DeActivIstDa As Boolean = False
            outcount = 16
            ' First pass over the configured outputs (Anzahl greater than 0), in ascending order.
            ' A bit newly seen on becomes LastActivBit and its number is written to the value; a
            ' remembered bit that is still on but no longer owns the value is switched off.
            ' Example: bit 3 is active and bit 5 gets set; in this cycle bit 5 takes over and 5 is
            ' written, and in the next cycle bit 3 is cleared. If two bits rise in the same cycle,
            ' the higher index wins.
            For ix = 1 To outcount
                If m_Out(ix).Anzahl > 0 Then
                    If VDF.ReadBitB(m_Out(ix).GR, m_Out(ix).PV, m_Out(ix).Offset, 1) = 1 Then
                        AnyrowActiv = True
                        If BitAry(ix - 1) And LastActivBit <> ix Then
                            VDF.WriteBitB(m_Out(ix).GR, m_Out(ix).PV, m_Out(ix).Offset, 1, 0)
                            BitAry(ix - 1) = False
                            DeActivIstDa = True
                        Else
                            BitAry(ix - 1) = True
                            LastActivBit = ix
                            If LastNumber <> LastActivBit Then
                                ' The value is written only when m_IN(1).Anzahl exceeds 2 and the
                                ' number differs from the last known value, so the same number is
                                ' not rewritten every cycle.
                                If m_IN(1).Anzahl > 2 Then
                                    VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl, LastActivBit)
                                End If
                            End If
                        End If
                    Else
                        ' A remembered bit that was switched off from outside counts as a
                        ' deactivation; writing 0 again keeps the output and BitAry in step.
                        If BitAry(ix - 1) Then
                            BitAry(ix - 1) = False
                            VDF.WriteBitB(m_Out(ix).GR, m_Out(ix).PV, m_Out(ix).Offset, 1, 0)
                            DeActivIstDa = True
                        End If
                    End If
                End If
            Next
            ' The value is reset to 0 only when every bit is now off and at least one was released
            ' in this cycle; LastActivBit 0 then marks that no output owns the value.
            If Not AnyrowActiv And DeActivIstDa Then
                LastActivBit = 0
                If m_IN(1).Anzahl > 2 Then
                    VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl, 0)
                End If
            End If
            ' Second pass, skipped in any cycle that released a bit, so a value just changed above
            ' is not immediately decoded again. It reads the value and, if it differs from
            ' LastActivBit, sets the matching output and clears all the others. Example: value 7
            ' sets output 7 and clears outputs 1 to 6 and 8 to 16; a value of 0 or above 16 clears
            ' all sixteen.
            If Not DeActivIstDa Then
                If m_IN(1).Anzahl > 2 Then
                    LastNumber = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl)
                    If LastNumber <> LastActivBit Then
                        For ix = 1 To outcount
                            If LastNumber = ix Then
                                If m_Out(ix).Anzahl > 0 Then
                                    VDF.WriteBitB(m_Out(ix).GR, m_Out(ix).PV, m_Out(ix).Offset, 1, 1)
                                End If
                                BitAry(ix - 1) = True
                            Else
                                If m_Out(ix).Anzahl > 0 Then
                                    VDF.WriteBitB(m_Out(ix).GR, m_Out(ix).PV, m_Out(ix).Offset, 1, 0)
                                End If
                                BitAry(ix - 1) = False
                            End If
                        Next
                        ' Without this, the next first pass would find the decoded output on but
                        ' not owning the value and switch it straight off again.
                        LastActivBit = LastNumber
                    End If
                End If
            End If
        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try

    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct) As Integer
    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
    End Function
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Beispiel Automation GmbH, www.beispiel-automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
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
    ''' Sums the character codes, takes the square root and converts the result to Integer, rounding
    ''' to the nearest whole number. For "AB": 65+66=131, the root is about 11.45, and the result is
    ''' "11". Empty input returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim CRCWert As Integer
        For ix = 0 To t.Length - 1
            CRCWert += Asc(t.Substring(ix, 1))
        Next
        CRCWert = Math.Sqrt(CRCWert)
        Return CRCWert.ToString
    End Function
    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Index 0, the value input, reports BYTE; every other index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Dim Rueckgabewert As String
            Select Case Index
                Case 0
                    Rueckgabewert = "BYTE"
                Case Else
                    Rueckgabewert = "BIT"
            End Select
            Return Rueckgabewert
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 returns the block's category instead of a parameter description,
                    ' looked up in Categories through the enum.
                    Return Categories(CategorieType.converter)
                Case 0
                    Return "value"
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
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Both branches return BIT, so every index, in range or not, is reported as a bit.
            Select Case Index
                Case 0 To 15
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 To 15
                    ' Descriptor indices are zero-based while the labels are one-based, so index 0
                    ' gives "Bit no.1" and index 15 gives "Bit no.16".
                    Return "Bit no." & (Index + 1).ToString
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.Out_Parameter_Optional
        Get
            Select Case Index
                ' Indices 0 to 15 cover the sixteen outputs counted by Out_Parameter_Length.
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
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
    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            ' Language 0 selects the German text; any other ID falls back to English.
            Select Case m_LanguageID
                Case 0
                    Return "Wert auf Bits dekodieren"
                Case 1
                    Return "decode value to bits"
                Case Else
                    Return "decode value to bits"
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
            Return False ' FB hat keine Grafische Oberfläche
        End Get
    End Property
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' FB_Execute reads this property, not the field, for every access. It must be assigned before
    ''' the first execution, or each call only records a NullReferenceException in FB_ErrorText.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Set(value As IVDF)
            m_VDF = value
        End Set
        Get
            Return m_VDF
        End Get
    End Property
    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(value As IVOK)
            m_CALROZO = value
        End Set
    End Property
    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property
    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Set(value As IVISAMVB)
            m_VISAMVB = value
        End Set
        Get
            Return m_VISAMVB
        End Get
    End Property
End Class
