Imports FB_Interfaces.Lannetec.FB_Error_Codes
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    ''' <summary>
    ''' Each value is the index of its name in Categories, so the enum and the array must stay in
    ''' the same order. IN_Parameter_Description(-1) relies on this to pick the category text.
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
    Private Enum Conditions
        FB_No_condition = 0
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


    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Milliseconds. The value is stored and returned unchanged through FB_Timeout.
    ''' </summary>
    Private m_Timeout As Integer = 1000   'ms

    Private m_Modus As Integer = 0 '0:normal 1:haltend 2:Fehlerstate

    Private m_Error As Integer
    Private m_Fehlerstring As String

    Private m_BinNochDran As Boolean    'WertGesetzt


    Private Helper As Boolean

    ''' <summary>
    ''' Chooses the language of FB_Description.
    ''' </summary>
    Private m_LanguageID As Integer
    Private m_Condition As Integer

    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    Private p_ErrorString As String = ""

    ''' <summary>
    ''' Slots 0 to 255 (256 entries) are filled by FB_Init. The logic reads only slot 1 of m_IN and
    ''' slots 1 to m_Out_Parameter_Length of m_Out.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private m_Name As String = "CALLARO FB BitCopy Fl"   'Anzeigender Name des FB's
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Private m_IN_Parameter_Length As Integer = 1    '= 0 keine Eingangsparameter; mindestens 1EP bei VDF OBJECT
    ''' <summary>
    ''' This is the upper bound of the output loop in FB_Execute, so output slots 1 through 10 are
    ''' written. Out_Parameter_Length also reports it.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 10  '= 1 mindestens 1AP bei VDF OBJECT

    ''' <summary>
    ''' Holds the last bit value seen, which is 0 or 1 once FB_Init or FB_Execute sets it.
    ''' FB_Execute writes outputs only when the current input differs from it, so the block reacts
    ''' to both rising and falling changes.
    ''' </summary>
    Private VorhWert As Integer = 0

    Private m_MainForm As Object

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the host's parameter arrays into m_IN and m_Out index by index. An array longer than
    ''' 256 entries throws IndexOutOfRangeException. Slots beyond a shorter array keep whatever an
    ''' earlier call stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        ' VorhWert is seeded from the same source FB_Execute reads, so the first execute writes
        ' nothing unless the input has changed since init. With a constant input the two always
        ' match, so the outputs are never written.
        If m_IN(1).Konstante IsNot Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
            ' This value is clamped to a bit as in FB_Execute, so a constant of "5" seeds 1. A non-numeric
            ' constant throws out of FB_Init, since nothing here catches it.
            VorhWert = CInt(m_IN(1).Konstante)
            If VorhWert < 0 Then VorhWert = 0
            If VorhWert > 1 Then VorhWert = 1
        Else
            ' A bit-bound input is read through VDF, which must be assigned before FB_Init runs.
            ' If slot 1 has neither a constant nor Anzahl = 1, VorhWert keeps its earlier value,
            ' which is 0 on first use.
            If m_IN(1).Anzahl = 1 Then
                VorhWert = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)         ' **** Offset bezieht sich immer auf Bit ****
            End If
        End If
    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value

        End Set
    End Property

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Returns 0 on every path, including after a caught exception. Callers learn of failures only
    ''' through FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused Then Exit Function

            Dim aktWert As Integer
            ' A non-empty constant takes priority over a VDF address, in the same order as
            ' FB_Init. A non-numeric constant makes CInt throw, and the Catch below records it.
            If m_IN(1).Konstante IsNot Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
                aktWert = CInt(m_IN(1).Konstante)
            Else
                If m_IN(1).Anzahl = 1 Then
                    aktWert = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)      ' **** Offset bezieht sich immer auf Bit ****
                Else
                    ' An input that is neither a constant nor a single bit leaves the outputs and
                    ' VorhWert untouched.
                    Exit Function
                End If
            End If

            ' Clamping maps any value above 1 to 1 and any negative value to 0. For example, a
            ' constant of "7" counts as 1 and "-3" counts as 0.
            If aktWert < 0 Then aktWert = 0
            If aktWert > 1 Then aktWert = 1

            ' Worked example: VorhWert is 0 and the input bit reads 1, so every output slot with
            ' Anzahl = 1 gets 1 and VorhWert becomes 1. The next call reading 1 again writes
            ' nothing. A later read of 0 writes 0 to the same outputs.
            If VorhWert <> aktWert Then
                For i = 1 To m_Out_Parameter_Length
                    ' Output slots not bound as a single bit are skipped, not written.
                    If m_Out(i).Anzahl = 1 Then     ' **** Anzahl = 1 bedeutet Bit ****
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, aktWert)    ' **** Offset bezieht sich immer auf Bit ****
                    End If
                Next
                ' VorhWert is updated only after all writes finish. If a write throws, it keeps
                ' the old value, so the next call repeats the whole set of writes.
                VorhWert = aktWert
            End If


        Catch ex As Exception
            ' The full exception text, stack trace included, replaces any earlier error text.
            ' Nothing here clears it after a later successful run.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Telvidor Eltenor"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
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
    ''' Adds the Asc code of every character and returns the rounded square root as text. For "AB"
    ''' the sum is 65 + 66 = 131, whose root of about 11.45 becomes 11, giving "11". An empty string
    ''' returns an empty string, and Nothing throws at t.Length.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim s As Integer
        For i = 0 To t.Length - 1
            s = s + Asc(t.Substring(i, 1))
        Next
        ' CInt rounds to the nearest integer, sending exact halves to the even neighbour.
        s = CInt(Math.Sqrt(s))
        Return s.ToString
    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property



    ''' <summary>
    ''' Every index, known or not, reports BIT.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2 and every other index reports 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 is the category query and answers with the data_management entry of Categories.
    ''' Index 0 describes the input as "State", and all other indexes get an empty string.
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "State"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' As with the inputs, every index reports BIT.
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 through 10 get "State" followed by the number, so 3 gives "State3". Any other
    ''' index gets an empty string.
    ''' </summary>
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10
                    Return "State" & Index
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 through 10 report 1, and any other index reports 0.
    ''' </summary>
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' The value is stored and returned as given. FB_Execute does not consult it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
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

    ''' <summary>
    ''' Language 0 yields the German text. Any other ID, including 1, yields the English one.
    ''' </summary>
    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Bit kopieren bei Flanken"
                Case 1
                    Return "copy bit on flank"
                Case Else
                    Return "copy bit on flank"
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
    ''' The Form argument is not consulted. A single stored object is returned or replaced whatever
    ''' Form is passed.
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
    ''' FB_Init and FB_Execute need this whenever the input or the outputs are bound by address. If
    ''' it is not set, the call throws: uncaught in FB_Init, but caught and stored in FB_ErrorText
    ''' by FB_Execute.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = value
        End Set
    End Property
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property
End Class
