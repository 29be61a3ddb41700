''' <summary>
''' Implements a host-loaded function block that produces a random integer between a minimum and a
''' maximum, both inclusive. The host passes parameter descriptors to FB_Init and sets VDF. It then
''' calls the parameterless FB_Execute, which takes each bound either from a constant or from a
''' process variable read through VDF and writes the result back through VDF. Most other members
''' only describe the block to the host: parameter counts, types and descriptions, its category, and
''' text that depends on the language. One Random object is shared by all instances and guarded by a
''' lock, and exceptions in FB_Execute are stored as text in FB_ErrorText instead of being rethrown.
''' </summary>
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
    ''' Fixed buffers of 256 descriptors (indices 0 to 255) that FB_Init fills and FB_Execute reads,
    ''' so a host array longer than 256 entries makes FB_Init throw.
    ''' </summary>
    Private m_IN() As FB_Interfaces.Lannetec.IFB.PV_Struct = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}
    Private m_Out() As FB_Interfaces.Lannetec.IFB.PV_Struct = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}

    Private m_Name As String = "CALLARO FB Random INT"
    ''' <summary>
    ''' Reported to the host through IN_Parameter_Length and Out_Parameter_Length: two inputs
    ''' (minimum and maximum) and one output (the random value).
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 1

    Private m_min As Integer
    Private m_max As Integer
    ''' <summary>
    ''' One generator serves every instance of the block, which is why FB_Execute wraps each draw in
    ''' a SyncLock on it.
    ''' </summary>
    Private Shared ReadOnly s_Rand As New Random

    ''' <summary>
    ''' Text that ShowMSG_Info and ShowMSG_Error display; it must be set before either is called.
    ''' </summary>
    Dim strMessageboxtext As String = ""

    ''' <summary>
    ''' Holds the full exception text of the most recent failure in FB_Execute; nothing in this
    ''' class clears it after a later successful run.
    ''' </summary>
    Private p_ErrorString As String = ""

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' The order matches CategorieType, so an enum value used as an index picks its name; for
    ''' example, data_management = 2 selects "data_management".
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Private m_MainForm As Object


    Private Enum Conditions
        FB_No_condition                  'Keine Bedingung
        FB_Zyklisch ' 1: Im Zyklustakt ohne Verzögerung und Verhinderung
        FB_VDF_BEDINGUNG '2
        FB_Sekuendlich
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel   '10
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        ''' <summary>
        ''' The explicit value breaks the sequence: the members before it run from 0 to 14, and the
        ''' members after it continue from 31, so FB_Startabgeschlossen is 31 and FB_LAST is 36.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen       ' Setzt den Status auf Eins, wenn alle VDF's geladen wurden
        FB_Beenden 'Beendet das VISAM
        FB_FehlerCALROZO             ' Es ist ein Mehrbenutzer Fehler aufgetreten in sofern auch "CALROZO_Verbunden = True"
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    Private Enum CategorieType
        none             'erscheint nicht zur Auswahl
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

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        ' wird nicht genutzt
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
    ''' Copies each host descriptor into the same index of m_IN and m_Out, so FB_Execute sees the
    ''' slot layout the host supplied; the Bedingung argument is not stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    ''' <summary>
    ''' Zeigt eine Message Box mit der Information in der Variable strMessageboxtext
    ''' </summary>
    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Zeigt eine Message-Box mit der Fehlermeldung
    ''' </summary>
    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs one cycle. It reads the minimum from m_IN slot 1 and the maximum from slot 2, draws a
    ''' value, and writes it to the process variable in m_Out slot 1; it leaves the output untouched
    ''' whenever a bound cannot be obtained.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Try
            ' Local alias of the shared generator, used both as the lock object and for the draw.
            Dim Rand As Random = s_Rand
            Dim index As Integer
            Dim min As Integer
            Dim max As Integer
            Dim pvInteger As Integer

                index = 1
                ' A constant takes priority over the process variable: any non-Nothing Konstante
                ' is used, and an empty one leaves min at 0 without reading VDF.
                If m_IN(index).Konstante IsNot Nothing Then
                    ' The string is converted implicitly to Integer, so "12" becomes 12, while
                    ' text that is not numeric throws and the exception ends up in p_ErrorString.
                    If m_IN(index).Konstante.Length > 0 Then min = m_IN(index).Konstante
                ElseIf m_IN(index).Anzahl > 15 Then
                    min = VDF.ReadInt(m_IN(index).GR, m_IN(index).PV)
                Else
                    Exit Try
                End If

                ' The maximum follows the same precedence as the minimum: a constant first, then a
                ' VDF read, otherwise exit.
                index = 2
                If m_IN(index).Konstante IsNot Nothing Then
                    If m_IN(index).Konstante.Length > 0 Then max = m_IN(index).Konstante
                ElseIf m_IN(index).Anzahl > 15 Then
                    max = VDF.ReadInt(m_IN(index).GR, m_IN(index).PV)
                Else
                    Exit Try
                End If

            ' Equal bounds end the cycle without a write, so with min 5 and max 5 the output keeps
            ' its previous value rather than being set to 5.
            If min = max Then
                Exit Try
            End If

            ' The exclusive upper bound of Random.Next is raised by one, so min 1 and max 6 yield
            ' 1 to 6. If min is greater than max, Next throws and the Catch below
            ' records the exception without writing the output.
            SyncLock Rand
                ' max + 1 would overflow at Integer.MaxValue, so that case takes the Double branch
                ' below.
                If max < Integer.MaxValue Then
                    pvInteger = Rand.Next(min, max + 1)
                Else
                    ' The width is computed in Double so it cannot overflow. With min 0 and max
                    ' 2147483647, the width is 2147483648, and NextDouble, always below 1, keeps
                    ' the floored result at or below 2147483647.
                    pvInteger = CInt(min + Math.Floor(Rand.NextDouble() * (CDbl(max) - min + 1)))
                End If
            End SyncLock

            index = 1
            ' The output is written only when its descriptor's Anzahl exceeds 15, matching the
            ' rule used for the inputs.
            If m_Out(index).Anzahl > 15 Then
                Call VDF.WriteInt(m_Out(index).GR, m_Out(index).PV, pvInteger, 0)
            End If
        Catch ex As Exception
            ' Any failure, including a VDF property that was never set, lands here, so the host
            ' has to read FB_ErrorText to notice it.
            Me.p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c)2016-2019 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.01.17"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Builds a checksum by adding the Asc code of every character and returning the square root of
    ''' the sum, rounded by CInt, as text. For example, "AB" gives 65 + 66 = 131, and the square
    ''' root of about 11.45 yields "11"; an empty string returns "".
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then
            FB_CRC = ""
            Exit Function
        End If

        Dim n As Integer

        For i = 0 To t.Length - 1
            n = n + Asc(t.Substring(i, 1))
        Next

        FB_CRC = CInt(Math.Sqrt(n)).ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    ''' <summary>
    ''' Indexes 0 and 1 are the two INT bounds; every other index reports "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "INT"
                Case 1 : Return "INT"

                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 2
                Case 1 : Return 2

                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 is answered with the block's category name instead of a parameter
                ' description, and here that name is "data_management".
                Case -1 : Return Categories(CategorieType.data_management)
                Case 0 : Return "Min."
                Case 1 : Return "Max."

                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "INT"

                Case Else : Return "INT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "RND Value"

                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 2

                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Stored and returned unchanged; nothing in this class evaluates it.
    ''' </summary>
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
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Sets the Language ID: 0 for German, 1 for English, etc.
    '''</summary>
    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 gives German text and 1 gives English; any other ID falls back to a third fixed
    ''' string.
    ''' </summary>
    ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0 : Return "Zufallszahlen erzeugen"
                Case 1 : Return "random value"
                Case Else : Return "randam values"
            End Select
        End Get
    End Property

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

    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is not consulted: every index reads and writes the same single m_MainForm
    ''' reference.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(value As Object)
            m_MainForm = value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reads the bounds and writes the result through this object, so the host must set
    ''' it before the first execute; otherwise the call fails and the error is recorded in
    ''' p_ErrorString.
    ''' </summary>
    Public Property VDF As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
