' Implements a function block that raises a completion signal once every connected bit input is
' set, then clears those inputs so they can be gathered again. The host passes input and output
' descriptors to FB_Init and sets VDF. Each FB_Execute call then reads the input bits through VDF,
' compares the combined result with the one remembered from the previous call, and acts only when
' it changes. On a change to all-set it writes the two outputs and zeroes the inputs. The next
' call sees the cleared inputs and stores the false state without writing. The remaining
' properties describe parameter counts, types and texts to the host.
Imports FB_Interfaces.Lannetec
Imports FB_Interfaces.Lannetec.IUDT
Imports System.AppDomain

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
    ''' Each array has 256 slots, indices 0 to 255. FB_Init fills them by position, and FB_Execute
    ''' reads input slots 1 to m_IN_Parameter_Length and output slots 1 and 2. A slot whose Anzahl
    ''' is not above zero counts as not connected and is skipped.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO BitCollector"
    ''' <summary>
    ''' This value sets both the number of input slots that FB_Execute reads and clears and the
    ''' count reported by IN_Parameter_Length, so changing it changes both.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 2
    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer

    ''' <summary>
    ''' Holds the result of the previous evaluation, which FB_Execute compares against so that
    ''' outputs are written only on the call where all inputs first become set. It starts False, so
    ''' a block with no connected inputs never acts.
    ''' </summary>
    Private allAktivSpeicher As Boolean
    Private strMessageboxtext As String = ""

    ''' <summary>
    ''' Backs FB_ErrorText and keeps the last exception text from FB_Execute until the host
    ''' overwrites it.
    ''' </summary>
    Private p_ErrorString As String = ""


    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Codes 15 to 29 are left unassigned, and FB_LAST follows the highest event code.
    ''' </summary>
    Private Enum Conditions As Integer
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
        FB_TagesAbschluss = 11 ' wenn das letzte Bild des jeweiligen Tages aufgerufen wird. Dann gibt es nur diesen einen Aufruf pro Tag!
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14

        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31 'Wird aufgerufen, wenn die InitPhase abgeschlossen wurde.
        FB_Beenden = 32 'Wird vor dem Verlassen des Programms aufgerufen

        FB_FehlerCALROZO = 33 'Wird aufgerufen, wenn Error 3 oder Error 4 von CALROZO aufgespielt wurde
        FB_Feldeingabe = 34 'Wird als letztes Event aufgerufen, also wenn die enter-Taste in einem Feld betätigt wurde, bevor der Focus das Feld wechselt
        FB_LayerÄnderung = 35 'Wird aufgerufen wenn eine Layer-Änderung erfolgt. Gibt als In Parameter die LayerNR mit. ==> nicht über Function Initiate, sondern über Function ProcessEvent(byval Event as Long, byval Parameter as string) as integer
        'Bei Startfeldern muss in nächstem Thread aufgerufen werden.
        FB_LAST = 36
    End Enum

    ''' <summary>
    ''' The values run from 0 to 9 in declaration order and serve as indices into Categories, so
    ''' both lists must keep the same order.
    ''' </summary>
    Private Enum CategorieType As Integer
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


#Region "Nötige Allgemeine Funktionen"

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor to the same index in m_IN or m_Out, so FB_Execute uses the host's own
    ''' array numbering. An array longer than 256 elements runs past the stored arrays and throws
    ''' IndexOutOfRangeException. A shorter one leaves the remaining slots as they were.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim M As Integer

        For M = 0 To IN_P.Length - 1
            m_IN(M) = IN_P(M) 'Eingangsvariablen merken beim Init
        Next M

        For M = 0 To Out_P.Length - 1
            m_Out(M) = Out_P(M) 'Ausgangsvariablen merken beim Init
        Next M

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        ' A paused value of -1 skips the whole evaluation and leaves the remembered state and all
        ' bits untouched.
        If FB_Paused = -1 Then
            Exit Function
        End If

        ' Any exception is caught here, including a NullReferenceException when VDF has not been
        ' set. Its text goes to FB_ErrorText, the function returns the default 0, and
        ' allAktivSpeicher keeps its old value.
        Try
            Dim allActiv As Boolean = False
            Dim i As Integer
            Dim Res As Integer

            'M01: lesen
            'Lesen 
            For i = 1 To (m_IN_Parameter_Length)
                ' A set bit makes allActiv True, and the first connected input that reads zero
                ' makes it False and ends the loop. The result is therefore True only if at least
                ' one input is connected and every connected one is set. Example: with inputs 1
                ' and 3 connected and reading 1 and 0, the result is False after the second read.
                If m_IN(i).Anzahl > 0 Then
                    Res = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, CInt(m_IN(i).Offset), 1)
                    If (Res <> 0) Then
                        allActiv = True
                    Else
                        allActiv = False
                        Exit For
                    End If
                End If

            Next


            'M02:  rechnen
            'Rechnen
            If allActiv = allAktivSpeicher Then Exit Function
            ' Reaching this point means the combined state changed. Only a change to True writes
            ' anything. A change to False, typically on the call after the inputs were cleared
            ' below, just updates allAktivSpeicher. Example: on the first call both inputs read 1,
            ' so the outputs are written, the inputs cleared and the memory set True. On the next
            ' call the inputs read 0, so the memory becomes False and nothing is written, and the
            ' outputs keep their values.
            If allActiv Then
                'M03: schreiben
                'Schreiben 
                If m_Out(1).Anzahl > 0 Then
                    ' Output slot 1 gets 1 as the fifth argument and slot 2 gets 0, in line with
                    ' the descriptions complete and complete(neg.) at output indices 0 and 1.
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, CInt(m_Out(1).Offset), 1, 1, 0)
                End If

                If m_Out(2).Anzahl > 0 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
                End If

                'M04: löschen
                'Löschen 

                'Eingang löschen 
                For i = 1 To m_IN_Parameter_Length
                    ' Zeroing every connected input makes the next call read False. That rearms
                    ' the block, so the next full set of inputs triggers the outputs again.
                    If m_IN(i).Anzahl > 0 Then
                        VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, CInt(m_IN(i).Offset), 1, 0, 0)
                    End If
                Next
            End If
            allAktivSpeicher = allActiv
        Catch ex As Exception
            p_ErrorString = ex.ToString()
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
            Return "1.0.0.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Builds a checksum string by summing the Asc code of every character and returning the
    ''' rounded square root of that sum as text. An empty string returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim Sum As Integer
        Dim i As Integer

        If t.Length = 0 Then Return ""

        For i = 0 To t.Length - 1
            Sum = Sum + Asc(t.Substring(i, 1))
        Next
        ' CInt rounds halves to the nearest even number. Example: "AB" gives 65 + 66 = 131, whose
        ' square root is about 11.45, so the result is "11".
        Sum = CInt(Math.Sqrt(Sum))
        Return Sum.ToString()
    End Function

#End Region

#Region "Eigenschaften"


    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Every index, including those outside 0 to 15, is reported as BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BIT"
                Case Else
                    'nicht definiert
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 1 report 2, while indexes 2 to 15 and any other index report 0. The host
    ''' interprets these codes.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 1
                    Return 2
                Case 2 To 15
                    Return 0
                Case Else
                    'nicht definiert
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the block's category name instead of an input description. It looks up
    ''' Categories with CategorieType.logic, which gives "logic".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.logic)
                Case 0 To 15
                    Return "Input"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 1
                    Return "BIT"
                Case Else
                    'nicht definiert
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "complete"
                Case 1
                    Return "complete(neg.)"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Both outputs report 1, and any other index reports 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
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

    Public ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1 'kann durch Nichtanwahl aller Bedingungen alleine über die Events aufgerufen werden
            'FB_Condition = 0 und FB_Condition = e.g. Conditions.FB_TagesAbschluss können gleichzeitig vorliegen
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 gives the German text, while 1 and any other value give the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Bit-Sammler"
                Case 1
                    Return "Bit collector"
                Case Else
                    Return "Bit collector"
            End Select
        End Get

    End Property

    ''' <summary>
    ''' IN_Parameter_Description(-1) indexes this array with a CategorieType value, so the entries
    ''' must line up with that enum.
    ''' </summary>
    Private Categories As String() = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Public Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    'Ist nur für den Bild FB relevant
    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    'NUR intern, braucht im User-Baustein daher nicht programmiert und für fb_get/set nicht verwendet zu werden!
    Dim m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    ''' <summary>
    ''' FB_Execute performs all bit reads and writes through this property, so it must be set before
    ''' the first execution.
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
