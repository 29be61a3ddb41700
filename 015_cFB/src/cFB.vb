Option Strict Off
Option Explicit On

Imports FB_Interfaces.Lannetec

Public Class cFB

    Implements IFB

    Dim m_VDF As IVDF
    Dim m_DEBUG As IDEBUG
    Dim m_CALROZO As IVOK
    Dim m_VISAMVB As IVISAMVB

    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean

    Dim m_LanguageID As Integer

    Dim m_Condition As Integer

    Dim m_FB_RunningTime As Long

    Dim m_FB_NR As Integer

    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB AND"

    ''' <summary>
    ''' This value is also the upper bound of the input loop in FB_Execute. It must stay at most
    ''' 255, because m_IN has slots 0 to 255.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 2

    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer


    ' FB einsortieren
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

    ' Parameter in der Konfiguration
    ''' <exclude/>
    Private Enum Conditions
        FB_No_condition = 0               ' nicht verwendet
        FB_Zyklisch = 1                   ' cyclically is called in any case
        FB_VDF_BEDINGUNG = 2              ' cyclically in depending on conditions specified in VDF
        FB_Sekuendlich = 3                ' every second 
        FB_Sekuendlich_10 = 4             ' all 10 seconds
        FB_Minütlich = 5                  ' every minute
        FB_Minütlich_5 = 6                ' all 5 minutes
        FB_Minütlich_10 = 7               ' all 10 minutes
        FB_Minütlich_15 = 8               ' all 15 minutes
        FB_Stündlich = 9                  ' every hour
        FB_Tageswechsel = 10              ' at start of the day
        FB_TagesAbschluss = 11            ' at end of the day
        FB_Wochenwechsel = 12             ' at end of the week
        FB_Monatswechsel = 13             ' at end of the month
        FB_Jahreswechsel = 14             ' at end of year
        FB_Bildwechsel = 30               ' on display change
        FB_Startabgeschlossen = 31        ' on completed start-up process
        FB_Beenden = 32                   ' at end of VISAM.exe
        FB_FehlerCALROZO = 33                 ' If CALROZO is in status or error state
        FB_Feldeingabe = 34               ' If a VDF field is changed
        FB_LayerÄnderung = 35             ' If a new Layer/sublayer is activated
        FB_LAST = 36                      'is never called
    End Enum
    
    ''' <summary>
    ''' Gets or sets the FB error string.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Dim strMessageboxtext As String = ""

    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get
            ' The getter always returns 0 and the setter ignores its value.
            Return Nothing      ' Integer Value
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Is VISAM Version 1.6.0.3 to high
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' FB is loaded into memory
    ''' </summary>
    ''' <param name="IN_P">not used in IO BLOCS</param>
    ''' <param name="Out_P">not used in IO BLOCS</param>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        Dim i As Integer

        ' Values are copied into fixed arrays of 256 slots. Any array with more than 256 elements
        ' throws IndexOutOfRangeException partway through, leaving earlier slots already replaced.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next i

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next i

    End Sub


    ''' <summary>
    ''' VISAM is exiting the runtime
    ''' </summary>
    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
        ' Returns 0, and no state is cleared.
        Return Nothing      ' Integer Value
    End Function
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' Executes the logical AND of the connected inputs and writes the result and its negation.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            If Me.FB_Paused = -1 Then Exit Function

            Dim Kontakt As Boolean = False

            ' Inputs are read from slot 1 up to m_IN_Parameter_Length, so slot 0 is never
            ' evaluated here. Unconnected inputs (Anzahl = 0) are skipped. If no input is
            ' connected at all, Kontakt stays False and the result is 0.
            For i As Integer = 1 To m_IN_Parameter_Length
                If m_IN(i).Anzahl > 0 Then
                    ' Only one bit is read per input, at the configured group, variable and
                    ' offset.
                    Dim bitValue As Integer = VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1)
                    ' With Option Strict Off, the Integer is converted to Boolean, so any nonzero
                    ' value counts as high.
                    If bitValue Then
                        Kontakt = True
                    Else
                        Kontakt = False
                        ' The first low input decides the AND. Later inputs are not read, so their
                        ' read errors cannot occur once a low input comes first.
                        Exit For
                    End If
                End If
            Next


            ' Output slot 1 takes the plain result, for example 1 only when every connected input
            ' is high. It is written only if an output is connected.
            If m_Out(1).Anzahl > 0 Then
                If Kontakt Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If
            End If

            ' Output slot 2 always gets the inverse of slot 1. With inputs 1, 1, 0 it receives 1
            ' and slot 1 receives 0.
            If m_Out(2).Anzahl > 0 Then
                If Kontakt Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                Else
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
            End If


        Catch ex As Exception
            ' Any exception stops the remaining writes, so slot 2 may keep its old value while
            ' slot 1 was already updated. The full exception text is kept for FB_ErrorText. The
            ' function still returns 0, as it does on success.
            p_ErrorString = ex.ToString
        End Try
    End Function


    ''' <summary>
    ''' Is executed by the main frame form
    ''' </summary>
    ''' <param name="IN_P">HAVE TO MATCH OF THE STRUCTURE OR MORE</param>
    ''' <param name="Out_P">HAVE TO MATCH OF THE STRUCTURE OR MORE</param>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
        ' This overload does not evaluate anything and always returns 0. The AND is computed only
        ' by the parameterless FB_Execute.
        Return Nothing      ' Integer Value
    End Function

    ''' <summary>
    ''' company name
    ''' </summary>
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "J.Doe"
        End Get
    End Property

    ''' <summary>
    ''' ©Copyright Company
    ''' </summary>
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2017 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    ''' <summary>
    ''' funtion version
    ''' </summary>
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    ''' <summary>
    ''' FB creation date 2005.12.31
    ''' </summary>
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.07.31"
        End Get
    End Property


    ''' <summary>
    ''' Is FB licensed (0 is not, 1 is yes)
    ''' </summary>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Calculates the checksum string (for FB licensing)
    ''' </summary>
    ''' <param name="t">string to be calculated</param>
    ''' <returns>checksum string</returns>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        ' An empty string yields an empty checksum rather than "0". A Nothing string throws here.
        If t.Length = 0 Then Return ""

        Dim crc As Integer

        For i As Integer = 0 To t.Length - 1
            ' Characters are summed by their Asc code. With default overflow checking, a very long
            ' string can overflow the Integer sum and raise OverflowException.
            crc = crc + Asc(t.Substring(i, 1))
        Next i
        ' The square root is rounded to the nearest Integer. For example, "AB" gives 65 + 66 =
        ' 131, and the square root of 131 is about 11.45, so the result is "11". Different strings
        ' with the same code sum give the same checksum.
        crc = CInt(Math.Sqrt(crc))
        ' The checksum is returned as decimal digits without padding.
        Return crc.ToString
    End Function


    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Return input parameter type from given index. PARAMETER must match of the structure or more.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                ' Every index, including those outside 0 to 16, reports BIT, so all inputs of this
                ' block are single bits.
                Case 0 To 16
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Returns the optional flag of the input parameter at index (0: value are check, 1: value are not check, >= 2: make popup menu)
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    ' Index 0 is flagged 2, which according to the summary above produces a popup
                    ' menu for the condition. All other inputs are flagged 0 and are checked.
                    Return 2        ' Condition
                Case Else
                    Return 0        ' Integer Value
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the input parameter description at index
    ''' </summary>
    ''' <param name="Index">If index = -1 return category</param>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 does not describe a parameter. It asks for the category name, taken
                    ' from Categories by enum position.
                    Return Categories(CInt(CategorieType.logic))
                Case 0 To 16
                    ' Descriptions are numbered by the raw index, so index 0 reads "Input 0"
                    ' although the evaluation loop starts at 1.
                    Return "Input " & Index.ToString
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Returns input parameter length
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Returns the output parameter type at index
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the output parameter description at index
    ''' </summary>
    ''' <param name="Index">If index = -1 retun category</param>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String _
        Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                ' Descriptions use indices 0 and 1 for the result and its negation, while
                ' FB_Execute writes them to slots 1 and 2.
                Case 0
                    Return "logic result"
                Case 1
                    Return "logic result(not)"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns an integer value for the optional parameters (0: value are check, 1: value are not check, >= 2: make popup menu)
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    ' Both outputs are flagged 1, so their values are not checked, and any other
                    ' index reports 0.
                    Return 1        ' no check
                Case 1
                    Return 1        ' no check
                Case Else
                    Return 0        ' must check
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Gets the length of the output parameters
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the FB ausführungs condition
    ''' </summary>
    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            ' A fixed -1 is reported regardless of m_Condition.
            Return -1   ' Integer Value
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the VISAM config.xml language id
    ''' </summary>
    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the FB help description
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            Dim strText As String = ""
            ' Language 0 returns the German text. Every other ID, including unknown ones, falls
            ' back to English.
            Select Case m_LanguageID
                Case 0
                    strText = "Logische UND Verknüpfung"
                    Return strText
                Case 1
                    strText = "Logical AND"
                Case Else
                    strText = "Logical AND"
            End Select
            Return strText
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets FB name
    ''' </summary>
    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the FB (data base) ID
    ''' </summary>
    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the IO Library timeout
    ''' </summary>
    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns is the FB available in the CE version of VISAM
    ''' </summary>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns is the FB available in the win32 version of VISAM
    ''' </summary>
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' FB version available for 32- and 64bit is this value false else true
    ''' </summary>
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Return False if the form has no output, True if it has
    ''' </summary>
    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property


    Dim m_MainForm As Object

    ''' <summary>
    ''' Gets or sets the main form object
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Entries are looked up by CategorieType value, so this list must keep the same order as that
    ''' enum. Here "logic" has to stay at position 1.
    ''' </summary>
    Private Categories() As String =
       {
               "none",
               "logic",
               "data_management",
               "math_functions",
               "converter",
               "impulse_signal_gen",
               "management_ratios",
               "timer",
               "controlling",
               "handling_input_ass"}


    ''' <summary>
    ''' Gets or sets VDF interface
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets CALROZO interface
    ''' </summary>
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets DEBUG interface
    ''' </summary>
    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets VISAMVB methods interface
    ''' </summary>
    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
