' Implements a function block that acts as a sixteen-channel OFF-ON-AUTO switch over process
' variables reached through the VDF interface. The caller assigns VDF and the other service
' properties, passes the input and output PV_Struct records to FB_Init, and then calls the
' parameterless FB_Execute. Each pass reads three command bits per input record and writes a
' two-bit result to the matching output record. The remaining members report fixed metadata the
' caller can query, such as parameter types, names, counts, platform flags and descriptive text.
' Exceptions raised while executing are kept as text and exposed through FB_ErrorText.
Imports FB_Interfaces.Lannetec
Imports System.ComponentModel


Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    ''' <summary>
    ''' Each value is used as an index into the Categories array, so the enum and the array must
    ''' keep the same order; for example, handling_input_ass = 9 selects the tenth string,
    ''' "handling_input_ass".
    ''' </summary>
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
    ''' The cyclic and time-based condition codes run from 1 to 14 and the event codes from 30 to
    ''' 36, with FB_LAST one above the last event code.
    ''' </summary>
    Private Enum Conditions
        'Bedingungen, Keiner=0
        FB_No_condition = 0
        'Ausführungsbedingungen, muss immer kleiner 128 sein. Die Zahl wird beim Funktionsbaustein eingetragen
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

    Dim m_VDF As IVDF
    Dim m_DEBUG As IDEBUG
    Dim m_CALROZO As IVOK
    Dim m_VISAMVB As IVISAMVB
    Dim m_Timeout As Int32 = 1000
    Dim m_Modus As Int32 = 0
    Dim m_Error As Int32
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    Dim m_LanguageID As Int32
    Dim m_Condition As Int32
    Dim m_FB_RunningTime As Int64
    Dim m_FB_NR As Int32
    ''' <summary>
    ''' VB array bounds are inclusive, so each array has 256 slots. FB_Init fills them from index 0,
    ''' while FB_Execute reads slots 1 to 16.
    ''' </summary>
    Dim m_IN(255) As PV_Struct
    Dim m_Out(255) As PV_Struct
    Dim m_Name As String = "CALLARO FB OOA_Multi_Switch"
    ''' <summary>
    ''' These counts are what IN_Parameter_Length and Out_Parameter_Length report, and they match
    ''' the sixteen indices (0 to 15) that the parameter metadata properties describe.
    ''' </summary>
    Dim m_IN_Parameter_Length As Int32 = 16
    Dim m_Out_Parameter_Length As Int32 = 16
    Dim m_Counter As Int32
    Dim m_Flank_high As Int32
    Dim m_Flank_low As Int32
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    ''' <summary>
    ''' This array must stay in the same order as CategorieType, because IN_Parameter_Description
    ''' indexes it with an enum value.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", _
    "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Dim m_MainForm As Object

    ''' <summary>
    ''' This holds the text of the last exception caught in FB_Execute. No shown code clears it
    ''' after a successful pass, so an old message stays until the caller sets a new value.
    ''' </summary>
    Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Sub New()

    End Sub


    Property FB_Paused() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Int32)

        End Set
    End Property
    ReadOnly Property FB_Threaded() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies element by element from index 0. An array longer than 256 raises
    ''' IndexOutOfRangeException, which is not caught here. Slots beyond the passed length keep
    ''' whatever they held before.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Int32) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        For i As Int32 = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i As Int32 = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Function FB_Reset() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    Function FB_Execute() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'Im Ausführungmodus_FB0 werden die Paramater erst beim Funktionsbaustein-Eintrag ausgewertet

        Dim ON_Status As Int16 = 0
        Dim OFF_Status As Int16 = 0
        Dim AUTO_Status As Int16 = 0
        Dim i As Int16 = 0


        ' Any exception ends the whole pass, so channels after the failing one are not processed
        ' on that call.
        Try
            ' When FB_Paused reports -1, the whole pass is skipped.
            If FB_Paused = -1 Then Exit Function
            ' Handles channels 1 through 16 by reading m_IN(i) and writing m_Out(i) with the same
            ' index, so input and output records must be supplied in matching positions.
            For i = 1 To 16 Step 1
                ' A channel needs at least three bits (ON at Offset, OFF at Offset+1, AUTO at
                ' Offset+2); records with fewer bits are skipped entirely.
                If m_IN(i).Anzahl > 2 Then ' der erste Eingang ist immer "state"
                    ON_Status = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1)
                    OFF_Status = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 1, 1)
                    AUTO_Status = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 2, 1)
                    ' The commands are ranked ON over OFF over AUTO. For example, with ON=0, OFF=1
                    ' and AUTO=1, the OFF branch writes the result, clears both command bits and
                    ' zeroes AUTO_Status, so the AUTO branch does not run. When no bit is set,
                    ' nothing is written and the output keeps its previous value.
                    If ON_Status = 1 Then
                        OFF_Status = 0
                        AUTO_Status = 0
                        ' The output is written only if it has at least two bits. The input
                        ' command bits below are cleared either way, so a short output record
                        ' makes the command be consumed without any effect.
                        If m_Out(i).Anzahl > 1 Then ' Der erste Ausgang ist immer "result"
                            ' The ON command writes the value 0 to both result bits.
                            VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                            VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset + 1, 1, 0, 0)
                        End If
                        ' All three command bits are cleared, so each command acts once. Without
                        ' this step, the same command would be applied again on every pass.
                        VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                        VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 1, 1, 0, 0)
                        VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 2, 1, 0, 0)
                    Else
                        ' In this branch the ON bit is already 0, so clearing only Offset+1 and
                        ' Offset+2 is enough to consume the command.
                        If OFF_Status = 1 Then
                            If m_Out(i).Anzahl > 1 Then ' Der erste Ausgang ist immer "result"
                                ' The OFF command writes 1 to the first result bit and 0 to the
                                ' second.
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 1, 0)
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset + 1, 1, 0, 0)
                            End If
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 1, 1, 0, 0)
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 2, 1, 0, 0)
                            ' This stops a simultaneous AUTO request from overwriting the OFF
                            ' result within the same pass.
                            AUTO_Status = 0
                        End If
                        If AUTO_Status = 1 Then
                            If m_Out(i).Anzahl > 1 Then ' Der erste Ausgang ist immer "result"
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                                ' The AUTO command writes 0 to the first result bit and 1 to the
                                ' second.
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset + 1, 1, 1, 0)
                            End If
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 1, 1, 0, 0)
                            VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset + 2, 1, 0, 0)
                        End If
                    End If
                End If

            Next
        Catch ex As Exception
            ' The function has no Return statement, so it returns the Int32 default of 0 whether
            ' or not an exception occurred. The only failure signal is FB_ErrorText. If VDF was
            ' never assigned, the resulting NullReferenceException ends up here.
            p_ErrorString = ex.ToString
        End Try

    End Function
    Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'Im Ausführungmodus_FB0 werden die Paramater erst beim Funktionsbaustein-Eintrag ausgewertet
    End Function


    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property
    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property
    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property
    ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get

    End Property

    ''' <summary>
    ''' Sums the character codes of the string, takes the square root, and returns it as decimal
    ''' text. An empty string returns an empty string. Example: "AB" gives 65 + 66 = 131; its square
    ''' root is about 11.45, which is stored as 11, so the result is "11".
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim Summe As Int32
        Dim i As Int32
        If t.Length = 0 Then Return ""
        For i = 0 To t.Length - 1 Step 1
            Summe += Asc(t.Substring(i, 1))
        Next

        ' Math.Sqrt returns a Double. Assigning it to the Int32 rounds to the nearest whole
        ' number, with halves going to the even neighbour, instead of truncating.
        Summe = Math.Sqrt(Summe)
        Return Summe.ToString()

    End Function

    ReadOnly Property FB_RunningTime() As Int64 Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Indices 0 to 15 are the sixteen channels and are typed BYTE. Every other index, including
    ''' negative ones, gets BIT.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Marks every channel parameter (indices 0 to 15) as optional with 1 and all other indices
    ''' with 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Int32) As Int32 Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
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
    ''' Index -1 returns the block's category name instead of a parameter name. Indices 0 to 15 give
    ''' "state0" to "state15", and any other index gives an empty string.
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.handling_input_ass)
                Case 0 To 15
                    Return "state" + CStr(Index)
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Int32 Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get

    End Property


    ReadOnly Property Out_Parameter_Type(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Result names are numbered the same way as the inputs, "result0" to "result15", and any other
    ''' index gives an empty string.
    ''' </summary>
    ReadOnly Property Out_Parameter_Description(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 To 15
                    Return "result" + CStr(Index)
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Int32) As Int32 Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Int32 Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get

    End Property

    Property FB_Condition() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the fixed value -1 regardless of what FB_Condition holds.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1

        End Get
    End Property

    Property FB_LanguageID() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language ID 0 selects the German text; every other ID, including unknown ones, selects the
    ''' English text.
    ''' </summary>
    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "AUS-EIN-AUTO Mehrkanalschalter"
                Case 1
                    Return "OFF-ON-AUTO multi switch"
                Case Else
                    Return "OFF-ON-AUTO multi switch"
            End Select
        End Get
    End Property


    Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set

    End Property

    Property FB_NR() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property


    Property FB_Timeout() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Int32)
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
    ''' <summary>
    ''' The Form argument is ignored, so every index reads and writes the same m_MainForm field.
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
    ''' This must be assigned before FB_Execute runs, because every bit read and write goes through
    ''' it.
    ''' </summary>
    Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get

        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set

    End Property

    Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB() As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
