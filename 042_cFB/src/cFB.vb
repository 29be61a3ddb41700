' Implements a function block that the host loads and that turns up to sixteen push-button bits
' into one toggling latch bit and its complement. The host fills the parameter descriptors through
' FB_Init, sets the VDF accessor, and then calls the parameterless FB_Execute again and again.
' Each call reads the button bits through VDF, finds rising edges by comparing against the states
' kept in PB_Int between calls, and writes the outputs back through VDF. The other properties
' describe the block to the host: parameter counts, types, labels, optionality, category and a
' description that depends on the language. Errors inside FB_Execute are kept as text in
' FB_ErrorText and are not returned as a code.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Private Helper As Boolean

    Dim m_LanguageID As Integer

    Private m_Condition As Integer
    Dim m_FB_RunningTime As Long

    Dim m_FB_NR As Integer
    ''' <summary>
    ''' Descriptor arrays filled by FB_Init, with a fixed 256 slots, so FB_Init throws
    ''' IndexOutOfRangeException if the host passes more. FB_Execute looks only at input slots 1 to
    ''' 16 and output slots 1 and 2. It treats an input with Anzahl of zero or less as unconnected,
    ''' and it writes an output only when its Anzahl is exactly 1.
    ''' </summary>
    Dim m_IN(0 To 255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(0 To 255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB Multi PushButton"
    ''' <summary>
    ''' Reported to the host by IN_Parameter_Length and Out_Parameter_Length as the largest number
    ''' of input and output parameters.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 16
    Dim m_Out_Parameter_Length As Integer = 2
    Dim m_Flank_high As Boolean
    ''' <summary>
    ''' Last seen state of each button, 0 or 1, kept between FB_Execute calls so that a button held
    ''' down counts as one rising edge only. Indices 1 to 16 are used, matching the input loop.
    ''' </summary>
    Private PB_Int(16) As Short
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""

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
    ''' Indexed by CategorieType values, so the enum and this array must keep the same order;
    ''' CategorieType.logic is 1 and yields "logic".
    ''' </summary>
    Private Categories() As String = {"none",
                        "logic",
                        "data_management",
                        "math_functions",
                        "converter",
                        "impulse_signal_gen",
                        "management_ratios",
                        "timer",
                        "control",
                        "handling_input_ass"}
    Private m_MainForm As Object

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' The getter has no statements, so it returns the Integer default 0, and the setter stores
    ''' nothing; the -1 check in FB_Execute therefore reads 0.
    ''' </summary>
    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' False converts to the Integer 0 here.
    ''' </summary>
    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Assigns each descriptor into m_IN and m_Out at the same index. FB_Execute works only from
    ''' these arrays, so it uses the layout given at the most recent FB_Init.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct,
                        ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct,
                        Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim I As Integer

        'Diese Sub wird immer zu Beginn aufgerufen, entweder wenn das Projekt geladen wird, oder wenn ein
        'SAA Prozess aus dem Client gestartet wird.

        For I = 0 To IN_P.Length - 1
            m_IN(I) = IN_P(I)
        Next I

        For I = 0 To Out_P.Length - 1
            m_Out(I) = Out_P(I)
        Next I

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

        'Diese Sub wird aufgerufen sobald ein SAA Prozess beendet werden soll

    End Sub

    ''' <summary>
    ''' Has no statements, so it returns the Integer default 0.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Runs one cycle: it gathers rising edges from all connected buttons, toggles the latch when
    ''' any edge is found, and otherwise only brings the complement output back in step with the
    ''' latch.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Dim I As Integer
        Dim Flank_deteced As Boolean = False
        Dim last_Pushbutton As Integer
        Dim Pushbutton_bool As Integer
        Dim global_one_Q As Integer
        Dim internal_latching_Q As Integer

        Try

            If Not FB_Paused = -1 Then
                Flank_deteced = False
                ' Example: if PB3 reads 1 while PB_Int(3) is 0, PB_Int(3) becomes 1 and an edge is
                ' flagged. If PB3 is still pressed on the next call, it finds PB_Int(3)=1 and
                ' flags nothing until it reads 0 again.
                For I = 1 To 16
                    If (m_IN(I).Anzahl > 0) Then
                        If (VDF.ReadBitB(m_IN(I).GR, m_IN(I).PV, m_IN(I).Offset, 1) = 1) Then 'check push button
                            If PB_Int(I) = 0 Then
                                PB_Int(I) = 1
                                Flank_deteced = True
                            End If
                        Else
                            PB_Int(I) = 0
                        End If
                    End If
                Next
                ' Any number of buttons rising in the same call produce a single toggle, not one
                ' toggle per button.
                If Flank_deteced = True Then

                    ' When output 1 is unconnected, internal_latching_Q stays 0, so every edge
                    ' takes the "latching off" branch.
                    If Not (m_Out(1).Anzahl <= 0) Then
                        internal_latching_Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                    End If
                    ' Toggle: a latch that reads 0 becomes 1 and output 2 gets 0; a latch that
                    ' reads 1 becomes 0 and output 2 gets 1.
                    If internal_latching_Q = 0 Then 'at flank and latching off
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0) ' latching on
                        End If
                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0) 'Q neg.
                        End If
                    ElseIf internal_latching_Q = 1 Then  'at flank and latching on
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) 'latching off
                        End If
                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0) 'Q neg.
                        End If
                    End If

                Else
                    m_Flank_high = False
                    If m_Out(1).Anzahl > 0 Then
                        internal_latching_Q = VDF.ReadBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1)
                        If internal_latching_Q = 1 Then Pushbutton_bool = 0
                        If internal_latching_Q = 0 Then Pushbutton_bool = 1
                    End If
                    ' A connected output 2 overwrites the inverted value set just above, so
                    ' Pushbutton_bool then holds the real complement bit. When output 2 is
                    ' unconnected, the two writes below are skipped anyway because they need
                    ' Anzahl = 1.
                    If m_Out(2).Anzahl > 0 Then
                        Pushbutton_bool = VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1)
                    End If
                    ' Example: the latch reads 0 and output 2 reads 0, so output 2 is set to 1.
                    ' When the two bits already differ, nothing is written.
                    If (internal_latching_Q = 0 And Pushbutton_bool = 0) Then
                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0) 'Q neg.
                        End If
                    End If
                    If (internal_latching_Q = 1 And Pushbutton_bool = 1) Then
                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0) 'Q neg.
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ' Stores the full exception text, which FB_ErrorText returns. A VDF left as Nothing
            ' ends up here as a NullReferenceException.
            p_ErrorString = ex.ToString
        End Try

        ' Every path, including the one through the exception handler, reports
        ' FB_ExecError.NoError_.
        Return (FB_ExecError.NoError_)


    End Function

    ''' <summary>
    ''' Has no Return statement, so it yields the Integer default 0.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'Ich biete mit dieser Funktion eine erweiterte Funktionalitaet an.Der Aufruf der Werte aus dem VariablenBereich wird vorher vom Client 
        'übernommen. Die Routine muss LEER bleiben.
    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "John Doe"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.10.26"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the Asc codes of all characters and returns the square root as whole-number text. For
    ''' example, "AB" gives 65 + 66 = 131, and the square root of 131, about 11.45, becomes "11". An
    ''' empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        'Radizieren des Summenchecks der ASCII-Codes des Kontrollstrings
        If t.Length = 0 Then Return ""
        Dim ergebnis As Integer
        Dim Zeichen As String
        Dim I As Integer
        For I = 0 To t.Length - 1
            Zeichen = t.Substring(I, 1)
            ergebnis += Asc(Zeichen)
        Next I
        ' Assigning the Double to an Integer rounds to the nearest whole number, with ties going
        ' to the even value.
        ergebnis = Math.Sqrt(ergebnis)
        Return (ergebnis.ToString)
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


#Region "FB_Inputs"


    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        'Diese Funktion dient dazu zu prüfen, ob das dievBASE-Level (...) richtig verknüpft sind
        Get
            ' Both branches return "BIT", so every input index is a bit parameter.
            Select Case Index
                Case 0 To 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    'Aussehen des FB
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Indices 0 to 15 cover all sixteen inputs, so each button may be left unconnected.
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get

    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            ' Index -1 asks for the block's category; any other index asks for an input label.
            Select Case Index
                Case -1
                    Return Categories(CategorieType.logic)
                Case Else
                    ' Index plus the string "1" is added as numbers, so index 0 gives "PB1" and
                    ' index 15 gives "PB16".
                    Return "PB" & CStr(Index + 1.ToString)
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        'Erklärt PSE höchstmögliche Anzahl von IN-Parametern
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
#End Region

#Region "FB_Outputs"
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        'Durch diese Funktion kann der Anwender die Beschriftungen eines
        'Bausteines im Block Editor selbst bestimmen.
        Get
            ' Labels for output parameter indices 0 and 1; any other index gets an empty label.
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
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Both outputs are optional; any other index is reported as not optional.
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

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        'Erklärt PSE höchstmögliche Anzahl der OUT-Parameter
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#End Region


    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Bildwechsel is set to 30, so the members after it run from 31 to 36 (FB_LAST = 36), while
    ''' the first fifteen take 0 to 14 and no member has a value from 15 to 29.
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
    ''' Reports -1 to the host as the required condition value.
    ''' </summary>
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
            ' Language ID 0 selects the German text; every other ID gets the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Multi Taster"
                Case 1
                    Return "Multi push button"
                Case Else
                    Return "Multi push button"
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

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Holds one object whatever Form argument is passed.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(value As Object)
            m_MainForm = value
        End Set
    End Property


    ''' <summary>
    ''' Must be set before FB_Execute runs, because every button and output access goes through this
    ''' object.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(value As IVDF)
            m_VDF = value
        End Set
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
        Get
            Return m_VISAMVB
        End Get
        Set(value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property

End Class
