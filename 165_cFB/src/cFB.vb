' Implements a stack counter function block for a host that first calls FB_Init with input and
' output parameter descriptors and then repeatedly calls the parameterless FB_Execute. Each call
' reads the current level back from an INT output and applies a reset. It then applies rising-edge
' fill and take-out pulses, clamped between a full and an empty threshold, and counts take-outs in
' a DINT total. The full bit, the empty bit and a 32-bit stack image are rewritten only when the
' update flag records a change. The other members report fixed metadata, and all process values
' pass through the VDF interface, which must be set before executing.
Option Explicit On
Option Strict Off

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    ''' <summary>
    ''' The ordinal values index the Categories array, so the members must stay in the same order as
    ''' that array's entries.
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
    ''' Members take the values 0 to 14 in order, FB_Bildwechsel is pinned at 30, and the members
    ''' after it continue from 31 to 35, so FB_Zyklisch is 1.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition '  no condition
        FB_Zyklisch '  cyclic execution
        FB_VDF_BEDINGUNG ' condition field
        FB_Sekuendlich '  every second
        FB_Sekuendlich_10 '  every 10 seconds
        FB_Minütlich  ' every minute
        FB_Minütlich_5 ' every 5 minutes
        FB_Minütlich_10 ' every 10 minutes
        FB_Minütlich_15 ' every 15 minutes
        FB_Stündlich ' every hour
        FB_Tageswechsel ' day change
        FB_TagesAbschluss ' day closing
        FB_Wochenwechsel ' week change
        FB_Monatswechsel ' month change
        FB_Jahreswechsel ' year change
        FB_Bildwechsel = 30 ' new screen
        FB_Startabgeschlossen ' after start
        FB_Beenden ' close account
        FB_FehlerCALROZO ' CALROZO error
        FB_Feldeingabe ' change to field input
        FB_LayerÄnderung ' new main layer active
        FB_LAST ' FB_LAST
    End Enum

#Region " Member Variables "
    Private m_VDF As FB_Interfaces.Lannetec.IVDF 'VDF Return
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG 'Debugger Return
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK 'CALROZO Return
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB '' VisamVB Information
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer 'Fehlercode
    Private m_Fehlerstring As String 'Fehlertext
    Private m_BinNochDran As Boolean ' Flat to show is FB have to be executed more times
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer 'condition
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Parameter descriptors with indices 0 to 255 (256 slots); FB_Init fills them from the host
    ''' arrays, and FB_Execute addresses slots 1 to 6 of each.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Stack_32"
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 6
    ''' <summary>
    ''' Current fill level. When the level output is wired, it is overwritten from that output INT
    ''' at the start of each execute, so the process value is the lasting store.
    ''' </summary>
    Private m_Counter As Integer
    ''' <summary>
    ''' Edge memories for the fill and take-out inputs. Each stays True while its input bit is held
    ''' at 1, so a held bit is counted only once.
    ''' </summary>
    Private PlFlanke As Boolean
    Private MiFlanke As Boolean
    Private MaxWert As Integer
    Private MinWert As Integer
    Private iEing As Integer
    ''' <summary>
    ''' Starts True so that the first execute writes every bit output. It is set again by FB_Init, a
    ''' reset, any counted pulse or a change on input 6, and cleared once the outputs are written.
    ''' </summary>
    Private update As Boolean = True
    ''' <summary>
    ''' Last sampled state of input 6. It starts at 1 and persists between calls, so a later execute
    ''' can tell that the input bit has changed.
    ''' </summary>
    Private ResLeer As Short = 1
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private inx As Integer
    ''' <summary>
    ''' Word offset of 0 or 1 that splits the 32 stack bits across two consecutive process values.
    ''' </summary>
    Private PV_Offs As Integer = 0
    ''' <summary>
    ''' Scratch value for the take-out total, reloaded from the DINT output before each increment.
    ''' </summary>
    Private Sum_Counter As Integer
#End Region

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

#Region "Properties"

    ''' <summary>
    ''' Indexed by CategorieType; IN_Parameter_Description(-1) returns the math_functions entry from
    ''' this array.
    ''' </summary>
    Private Categories() As String = { _
        "none", _
        "logic", _
        "data_management", _
        "math_functions", _
        "converter", _
        "impulse_signal_gen", _
        "management_ratios", _
        "timer", _
        "controlling", _
        "handling_input_ass" _
    }

    '/////////////////////////////////////////////////////////////////////////////////////////
    'Name:    Property FB_Paused 
    'Function:    Used to show if function is paused. 
    'Returns: 0 = Function is not paused.
    '         1 = Function is paused. 
    'Notes:   
    '/////////////////////////////////////////////////////////////////////////////////////////
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////////////////////
    'returns 0 = non threaded function 
    '        1 = threaded function
    '/////////////////////////////////////////////////////////////////////////////////////////
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies element by element into the fixed 256-slot arrays, so a host array with more than 256
    ''' elements raises IndexOutOfRangeException. Setting update forces every bit output to be
    ''' rewritten on the next execute.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, _
                            ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        ' This function is used to Initialize your FB
        ' The main aim of this function is to initialize any parameters required by your function. 
        ' This function is executed once every time its associated event is triggered.

        ' Copy the parameters from IN_P to m_IN and from Out_P to m_Out
        For inx As Integer = 0 To IN_P.Length - 1
            m_IN(inx) = IN_P(inx)
        Next
        For inx As Integer = 0 To Out_P.Length - 1
            m_Out(inx) = Out_P(inx)
        Next
        update = True
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
        'Optional
        '    'Save memory. 
    End Sub

    ''' <summary>
    ''' Has no Return statement, so it yields the default 0 and leaves the level, edge memories and
    ''' update flag as they are.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
        'Reset function and make it ready for new execution. 
        'Optional 'Prepare your FB for reset. For example, Values of variables 
        ' that were changed during the Execution process will be set to their default value. 
    End Function

    ''' <summary>
    ''' Slots are used as follows. Inputs: 1 fill pulse, 2 take-out pulse, 3 reset, 4 full
    ''' threshold, 5 empty threshold, 6 res.St. state. Outputs: 1 level INT, 2 full bit, 3 empty
    ''' bit, 4 stack image, 5 DINT take-out total, 6 res.St. request bit. A slot counts as wired
    ''' when its Anzahl is above 0 for bit access, above 15 for INT access and above 31 for DINT
    ''' access. Every path yields the default 0.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'Execute your Function. 
        'The return value can me one of the following: 
        '   0 = "Finished AND need to be executed at least one more time”  
        '   1 = "Finished AND NEED NOT be executed again” –  
        '   -1 = "Waiting for response from thread" (this feature is supported by threaded FB’s) 
        '   Return Value 2 is reserved. 

        'Optional
        'Execute thread (if applicable). 
        If FB_Paused = vbTrue Then
            Exit Function
        End If

        ' IN_Pluss ( 0 = Enable, 1 = Pluse positiv, 2 = Pluse negative, 3 = Reset, 4 = Max Pegel , 5 = Min Pegel, 6 = ResSt. bei min abschalten )
        ' Out_Pluss ( 0 = Füllstand als Wert, 1 = Pegel voll (Bit), 2 = Pegel leer (Bit), 3 = Stapel, 4 = AusgangsStapel, 5 = Summe der Ausgänge, 6 = ResSt. wegnehmen )
        If (m_IN(3).Anzahl > 0) Then
            ' The reset input bit is cleared once it has been seen, so setting it once causes one
            ' reset. The level, the full and empty bits and the take-out total are zeroed, and
            ' update makes the stack image follow.
            If (VDF.ReadBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1) = 1) Then 'RESET
                VDF.WriteBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1, 0, 0)
                m_Counter = 0
                update = True

                If (m_Out(1).Anzahl > 15) Then
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                End If
                If (m_Out(2).Anzahl > 0) Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
                If (m_Out(3).Anzahl > 0) Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
                If (m_Out(5).Anzahl > 31) Then
                    VDF.WriteDint(m_Out(5).GR, m_Out(5).PV, 0, 0)
                End If
            End If
        End If

        ' Reading the level back on each call lets other code change it between calls; right after
        ' a reset this returns the 0 just written.
        If (m_Out(1).Anzahl > 15) Then
            m_Counter = VDF.ReadInt(m_Out(1).GR, m_Out(1).PV)
        End If

        'Wert am Eingang 4 (Maximaler Pegel) prüfen, und als MaxWert übernehmen
        iEing = 4
        ' Threshold source priority: a non-empty constant string wins, then an INT process value,
        ' then the default of 32, which equals the number of bits in the stack image.
        MaxWert = 32
        If (m_IN(iEing).Konstante IsNot Nothing AndAlso m_IN(iEing).Konstante.Length > 0) Then
            MaxWert = CInt(m_IN(iEing).Konstante)
        ElseIf (m_IN(iEing).Anzahl > 15) Then
            MaxWert = VDF.ReadInt(m_IN(iEing).GR, m_IN(iEing).PV)
        End If

        'Wert am Eingang 5 (Minimaler Pegel) prüfen, und als MinWert übernehmen
        iEing = 5
        ' Uses the same priority as the full threshold with a default of 0. A DINT is read when
        ' the slot is wide enough, otherwise an INT.
        MinWert = 0
        If (m_IN(iEing).Konstante IsNot Nothing AndAlso m_IN(iEing).Konstante.Length > 0) Then
            MinWert = CInt(m_IN(iEing).Konstante)
        ElseIf (m_IN(iEing).Anzahl > 31) Then
            MinWert = VDF.ReadDint(m_IN(iEing).GR, m_IN(iEing).PV)
        ElseIf (m_IN(iEing).Anzahl > 15) Then
            MinWert = VDF.ReadInt(m_IN(iEing).GR, m_IN(iEing).PV)
        End If

        If (m_IN(1).Anzahl > 0) Then
            ' Only the cycle in which the bit goes from 0 to 1 counts. Example with MaxWert 32:
            ' one edge raises level 31 to 32; the next edge leaves it at 32 but still sets update.
            If (VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1) Then 'PLUS
                If PlFlanke = False Then
                    'Wert prüfen (nicht größer als Pegel voll) und Grenzwert setzen
                    If m_Counter < MaxWert Then

                        m_Counter += 1
                        If (m_Out(1).Anzahl > 15) Then
                            VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                        End If
                    End If
                    update = True
                    PlFlanke = True
                End If
            Else
                PlFlanke = False
            End If
        End If
        If (m_IN(2).Anzahl > 0) Then
            If (VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1) Then 'MINUS
                If MiFlanke = False Then


                    'summierter Ausgangswert erhöhen
                    If (m_Out(5).Anzahl > 31) And (m_Counter > MinWert) Then
                        Sum_Counter = VDF.ReadDint(m_Out(5).GR, m_Out(5).PV)
                        Sum_Counter += 1
                        VDF.WriteDint(m_Out(5).GR, m_Out(5).PV, Sum_Counter, 0)
                    End If


                    'Wert prüfen (nicht kleiner als Pegel leer) und Grenzwert setzen
                    If m_Counter > MinWert Then
                        m_Counter -= 1
                        If (m_Out(1).Anzahl > 15) Then
                            VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_Counter, 0)
                        End If
                    Else
                        ' At the empty threshold, a take-out samples input 6 instead. If input 6
                        ' is unwired, ResLeer keeps its last value, and any value other than 1
                        ' sets output 6.
                        If (m_IN(6).Anzahl > 0) Then
                            ResLeer = VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) 'ResSt. wegnehmen
                        End If
                        If ResLeer <> 1 Then
                            If (m_Out(6).Anzahl > 0) Then
                                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) 'ResSt. wegnehmen
                            End If
                        End If
                    End If
                    update = True
                    MiFlanke = True
                End If
            Else
                MiFlanke = False
            End If
        End If

        ' Compares the stored ResLeer with the live input 6 bit, so a change of that input alone,
        ' with no pulse, still refreshes the empty output.
        If (m_IN(6).Anzahl > 0) Then
            If (ResLeer = 1) And (VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) = 0) Then
                update = True
            End If
            If (ResLeer = 0) And (VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) = 1) Then
                update = True
            End If
        End If

        'wenn sich der Stapel geändert hat, Ausgänge übernehmen
        If update = True Then

            If (m_Out(2).Anzahl > 0) Then
                'max Pegel erreicht
                If m_Counter >= MaxWert Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                End If
            End If

            If (m_Out(3).Anzahl > 0) Then
                'leer und ResSt fehlt
                If (m_Counter <= MinWert) Then
                    If (m_IN(6).Anzahl > 0) Then
                        ResLeer = VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) 'ResSt. wegnehmen
                    End If
                    If ResLeer = 1 Then
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                    End If
                Else
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            End If

            'Gefüllte Pegel im Ausgangsstapel
            If (m_Out(4).Anzahl > 31) Then
                For inx = 0 To 31
                    If inx > 15 Then
                        PV_Offs = 1
                    Else
                        PV_Offs = 0
                    End If
                    If inx < m_Counter Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV + PV_Offs, inx - PV_Offs * 16, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV + PV_Offs, inx - PV_Offs * 16, 1, 0, 0)
                    End If
                Next
            End If

            ' Cleared only after all outputs are written, so the bit outputs are left alone on
            ' calls where nothing changed.
            update = False

        End If

    End Function

    ''' <summary>
    ''' Leaves its arguments untouched and returns the default 0; the counting happens in the
    ''' parameterless overload.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, _
                                    ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'DO NOT DELETE - SILENT return code ;-)
        'Optional
        'Execute thread (if applicable). 
    End Function

#End Region

#Region " Functions "

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jane Roe"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Controls GmbH, www.vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.21"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of t and assigns the square root to an Integer, which rounds to the
    ''' nearest whole number under Option Strict Off. Example: "AB" gives 65+66 = 131, whose root is
    ''' about 11.45, so the result is "11". An empty string returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then
            Return ""
        End If
        Dim r As Integer = 0
        For inx As Integer = 0 To t.Length - 1
            r += Asc(t.Substring(inx, 1))
        Next inx
        r = Math.Sqrt(r)

        Return r.ToString()
    End Function

#If Not VIS_V4 Then
    ''' <summary>
    ''' Compiled only when VIS_V4 is not defined.
    ''' </summary>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
#End If

    ''' <summary>
    ''' Returns a type string for each zero-based slot; index 5 and every other index, through Case
    ''' Else, answer "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "INT"
                Case 4
                    Return "INT"
                Case 5
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 answers 2 and indices 1 to 5 answer 0. The Case Else False is converted to 0 under
    ''' Option Strict Off.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 asks for the category name rather than a slot label; unknown indices return an
    ''' empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.math_functions)  ' benennung VDF Gruppe
                Case 0
                    Return "fill +1"
                Case 1
                    Return "take out"
                Case 2
                    Return "reset"
                Case 3
                    Return "full threshold"
                Case 4
                    Return "empty threshold"
                Case 5
                    Return "res.St. emty"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Reports 6 slots, which matches the zero-based descriptions for indices 0 to 5.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Zero-based like the input table; slots 3 and 4 are declared DINT, and everything from index
    ''' 5 on is "BIT".
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "DINT"
                Case 4
                    Return "DINT"
                Case 5
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "fill level"
                Case 1
                    Return "full"
                Case 2
                    Return "empty"
                Case 3
                    Return "stack"
                Case 4
                    Return "out count"
                Case 5
                    Return "take res.St."
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Follows the input pattern: index 0 answers 2, indices 1 to 5 answer 0, and Case Else False
    ''' becomes 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case Else
                    Return False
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

    ''' <summary>
    ''' Always requests FB_Zyklisch, numeric value 1, so the block is asked to run every cycle,
    ''' which gives the edge memories a chance to see each input go low.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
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
    ''' <summary>
    ''' Language 0 returns the German name; every other ID falls back to the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0 ' deutsch
                    Return "Stapelzähler"
                Case 1 ' englisch
                    Return "stack counter"
                Case Else
                    Return "stack counter"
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
    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; get and set both work on the single stored object.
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
    ''' FB_Execute makes every process value read and write through this interface, so it must be
    ''' assigned before the first execute.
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

#End Region

End Class
