' Converts between hexadecimal text and integer values held in VDF process variables, as a
' function block driven through the IFB interface. The host passes parameter descriptors to
' FB_Init, which copies them into the m_IN and m_Out tables. The host must also set VDF before
' calling FB_Execute, which does all its reading and writing through that reference. FB_Execute
' chooses between two modes. In the in-place two-way mode, each input shares its address with the
' opposite output, and static last values decide which side changed. In the one-way mode, each
' configured direction is converted on every call. The other members report fixed metadata and
' parameter layout, or store values set by the host.
Option Explicit On
Option Strict On

Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

#Region "Fields"

    ''' <summary>
    ''' Member values line up with positions in Categories, so converter is 4 and Categories(4) is
    ''' the string returned by IN_Parameter_Description(-1).
    ''' </summary>
    Private Enum CategorieType
        none = 0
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

    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    ''' <summary>
    ''' Only stored and returned through FB_Timeout; nothing in this class waits on it.
    ''' </summary>
    Private m_Timeout As Integer = 1000 ' in millisekunden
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
    ''' Holds the text of the last exception caught in FB_Execute. It is never cleared there, so it
    ''' stays until the host overwrites it through FB_ErrorText.
    ''' </summary>
    Private p_ErrorString As String = ""
    Private Autoclose As Integer
    Private AutocloseTime As Date
    'Enumeration aller verfügbaren bedingungen !!!
    'Die Werte muessen immer gleich bleiben, auch wenn neue hinzukommen!
    Private Enum Conditions
        FB_No_condition = 0         '// Zusätzliche Bedingung. Ansonsten gelten die M-Zeichen in V-KON
        FB_Zyklisch               '// Abhängig von Zyklischer Verarbeitung in V-KON
        FB_VDF_BEDINGUNG          '// Abhängig vom Bedingungsfeld VDF
        FB_Sekuendlich            '// Jedesmal triggern
        FB_Sekuendlich_10         '// Alle 10 sekunden ausführen usw.
        FB_Minütlich              '// Jede Minute triggern
        FB_Minütlich_5            '// Alle 5 Minuten triggern
        FB_Minütlich_10           '// Alle 10
        FB_Minütlich_15           '// Alle 15
        FB_Stündlich              '// Stündlich triggern
        FB_Tageswechsel           '// Zu Beginn des Tages nach 24 Uhr
        FB_TagesAbschluss         '// Kurz vor 24 Uhr
        FB_Wochenwechsel          '// Zu Beginn der Woche
        FB_Monatswechsel          '// Zu Beginn des Monatswechsel
        FB_Jahreswechsel          '// Zu Beginn des Jahreswechsel
        ''' <summary>
        ''' The explicit 30 leaves 15 to 29 unused after FB_Jahreswechsel, which is 14. The members
        ''' after it count on from 30, so FB_LAST is 36.
        ''' </summary>
        FB_Bildwechsel = 30       '// FB wird durch Bildwechsel ausgelöst
        FB_Startabgeschlossen     '//  Nach dem Start einmal ausführen, danach nie wieder
        FB_Beenden                '// Beim Beenden des CALROZO, Zusätzliche Bedingung
        FB_FehlerCALROZO              '// zusätzliche Bedingung. Wird Ausgeführt wenn ein Fehler auftritt
        FB_Feldeingabe            '// Wird durch Feldeingabe ausgelöst
        FB_LayerÄnderung          '// Wird durch eine Layer ändderung ausgelöst
        FB_LAST                   '// EOE

    End Enum

    ''' <summary>
    ''' Fixed tables of 256 descriptors, indices 0 to 255, filled by FB_Init. FB_Execute reads only
    ''' entries 1 and 2 of each table.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB HEX_DEC"
    ''' <summary>
    ''' Reported to the host as the input count, so the type and description properties give meaning
    ''' to indices 0 and 1.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 2
    ''' <summary>
    ''' The order must match CategorieType, because descriptions index into this array by that
    ''' numbering.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

#End Region

#Region "Function Block: Start, Stop, Execute"

    Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            FB_Threaded = 0
        End Get
    End Property


    ''' <summary>
    ''' Copies each descriptor element by element into the fixed tables. Entries beyond the given
    ''' arrays keep their earlier contents, and an array with more than 256 elements throws
    ''' IndexOutOfRangeException. Bedingung is not used.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        Dim i As Integer

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

        ' Hier ggf. TP's auschalten. Das muss so sein, bevor der umgebende Master schließt

    End Sub

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText

        Get
            FB_ErrorText = p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Has no body, so it returns 0 and changes no state.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset


    End Function

    ''' <summary>
    ''' Any exception, including one from VDF being Nothing, is caught and its text stored in
    ''' p_ErrorString. The function returns 0 on every path.
    ''' </summary>
    Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            ' Returns at once without writing anything when FB_Paused reads -1.
            If Me.FB_Paused = -1 Then Exit Function
            ' Both conversion directions are configured. The in-place mode below only runs when
            ' each input shares its address with the opposite output. If all four are set but the
            ' addresses differ, the separate-address path below runs.
            If (m_IN(1).Anzahl > 0 And m_IN(2).Anzahl > 0 And m_Out(1).Anzahl > 0 And m_Out(2).Anzahl > 0) AndAlso (m_IN(1).GR = m_Out(2).GR AndAlso m_IN(1).PV = m_Out(2).PV AndAlso m_IN(2).GR = m_Out(1).GR AndAlso m_IN(2).PV = m_Out(1).PV) Then
                If m_IN(1).GR = m_Out(2).GR AndAlso m_IN(1).PV = m_Out(2).PV AndAlso m_IN(2).GR = m_Out(1).GR AndAlso m_IN(2).PV = m_Out(1).PV Then

                    ' Static locals keep their values between calls on this instance, starting at
                    ' 0 and "0". They hold the last known state of each field so the next call can
                    ' tell which one the user changed.
                    Static lastValueNew As Integer = 0
                    Static lastValueHexNew As String = "0"
                    Dim iret As Integer = 0
                    Dim longaaaa As Object
                    Dim len As Integer = 0

                    Dim tempVal As String = ""
                    Dim tempValHex As Integer

                    ' Anzahl divided by 8 gives the character count passed to ReadASCII. CInt
                    ' rounds halves to even, so 32 gives 4, 12 gives 2 and 20 gives 2.
                    len = m_IN(1).Anzahl
                    len = CInt(len / 8)
                    tempVal = VDF.ReadASCII(m_IN(1).GR, m_IN(1).PV, len)
                    tempValHex = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)


                    ' A change in the decimal field alone sets iret to 1. A change in the text
                    ' sets it to 2, which wins even when both fields changed. When neither
                    ' differs, iret stays 0 and nothing is written.
                    If lastValueNew <> tempValHex Then
                        iret = 1
                    End If

                    If lastValueHexNew <> tempVal Then
                        iret = 2
                    End If

                    Select Case iret
                        Case 1
                            ' dec to hex
                            tempVal = "0000" & Hex(tempValHex)
                            tempVal = Microsoft.VisualBasic.Right(tempVal, 4)
                            VDF.WriteASCII(m_Out(2).GR, m_Out(2).PV, tempVal, 0)

                            ' store the last value
                            lastValueHexNew = tempVal
                            ' The hex output shares the input 1 address. Storing the written text
                            ' here stops it from being taken as a fresh hex entry on the next
                            ' call, provided ReadASCII returns it unchanged.
                            lastValueNew = tempValHex
                        Case 2

                            ' Stays 0 if the text is empty or the conversion throws, and 0 is then
                            ' written to the decimal field.
                            Dim decValue As Integer = 0

                            Try
                                Dim len2 As Integer

                                Dim HEXSTR As String = ""
                                len2 = m_IN(1).Anzahl
                                len2 = CInt(len2 / 8)
                                ' Rereads the same field as tempVal. Only this copy is trimmed for
                                ' parsing; the untrimmed tempVal is what gets stored for
                                ' comparison.
                                HEXSTR = VDF.ReadASCII(m_IN(1).GR, m_IN(1).PV, len2)
                                If Not HEXSTR Is Nothing AndAlso HEXSTR.Length > 0 Then
                                    HEXSTR = HEXSTR.Trim

                                    Try
                                        ' Val treats the "&H" prefix as hexadecimal, so "1A" gives
                                        ' 26. CInt throws when the result falls outside the
                                        ' Integer range.
                                        decValue = CInt(Val("&H" & HEXSTR))
                                    Catch ex As Exception
                                        longaaaa = -1
                                    End Try

                                Else

                                End If

                            Catch ex As Exception

                            End Try

                            ' The decimal output shares the input 2 address, so this value is what
                            ' the next call reads back as tempValHex.
                            VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, decValue, 0)
                            ' store the last value
                            lastValueHexNew = tempVal
                            ' With both stored values matching the fields, later calls take
                            ' neither branch until one side is edited.
                            lastValueNew = decValue
                        Case Else
                            ' nix
                    End Select

                End If
            Else

                ' One-way mode. Each direction runs when its own input and output both have a
                ' nonzero Anzahl, and it runs on every call without a change check.
                If m_IN(1).Anzahl > 0 AndAlso m_Out(1).Anzahl > 0 Then

                    Dim HexStr As String = ""
                    Dim len As Integer
                    Dim dec As Integer = 0
                    len = m_IN(1).Anzahl
                    ' Uses the same character count rule and rounding as the in-place path.
                    len = CInt(len / 8)
                    HexStr = VDF.ReadASCII(m_IN(1).GR, m_IN(1).PV, len)

                    If Not HexStr Is Nothing AndAlso HexStr.Length > 0 Then
                        HexStr = HexStr.Trim

                        Try
                            dec = CInt(Val("&H" & HexStr))
                        Catch ex As Exception
                            ' Unlike the in-place path, a conversion that throws writes -1 here.
                            ' Empty or missing text still writes 0.
                            dec = -1
                        End Try

                    Else

                    End If

                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, dec, 0)
                End If

                If m_IN(2).Anzahl > 0 AndAlso m_Out(2).Anzahl > 0 Then
                    ' Same padding and truncation to four digits as the in-place path, so 10
                    ' becomes "000A".
                    Dim temp As String = "0000" & Hex(VDF.ReadInt(m_IN(2).GR, m_IN(2).PV))
                    temp = Microsoft.VisualBasic.Right(temp, 4)
                    VDF.WriteASCII(m_Out(2).GR, m_Out(2).PV, temp, 0)
                End If

            End If

        Catch ex As Exception
            ' This string is the only place FB_Execute reports a failure; the return value does
            ' not change.
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' This overload has no body, so it returns 0 and leaves its arguments untouched.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

#End Region

#Region " User Defined Properties: Get "

    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "J. Doe, M. Roe"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH. www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            FB_Version = "1.0.0.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and rounds it with CInt. For example, "AB"
    ''' gives 65 + 66 = 131, whose root of about 11.45 rounds to 11. Empty text returns an empty
    ''' string, not "0".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC       'Stand 2013.05.29
        If t.Length = 0 Then Return ""
        Dim Retval As Integer, i As Integer
        For i = 0 To t.Length - 1
            Retval += Asc(t.Substring(i, 1))
        Next
        Retval = CInt(Math.Sqrt(Retval))
        Return Retval.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

#End Region


#Region " IN_Parameter as Array"

    ''' <summary>
    ''' Index 0 reports STRING, and every other index reports INT, including indices beyond
    ''' IN_Parameter_Length.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case Is = 0
                    IN_Parameter_Type = "STRING"
                Case Is = 1
                    IN_Parameter_Type = "INT"
                Case Else
                    IN_Parameter_Type = "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Both declared inputs report 1. FB_Execute skips any direction whose descriptor has Anzahl 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case Else : Return 0
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Index -1 is not a parameter; it returns the block's category name from Categories.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(4)
                Case 0
                    Return "HEX"
                Case 1
                    Return "DEC"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

#End Region

#Region " Out_Parameter as Array "

    ''' <summary>
    ''' Index 0 is the decimal result and index 1 the hex text. Indices past Out_Parameter_Length
    ''' fall through to BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.OUT_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "STRING"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "DEC"
                Case 1
                    Return "HEX"
                Case Else
                    ' An empty description marks an index with no output behind it.
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

#End Region

#Region "Condition related Properties"
    ''' <summary>
    ''' Stored for the host only; FB_Execute does not consult it.
    ''' </summary>
    Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 whatever value FB_Condition holds.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            FB_ConditionMust = -1
        End Get
    End Property
#End Region

#Region " User defined properties: Set "

#Region " LanguageID "

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

#End Region

#End Region

#Region "Property related functions: returning strings"
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' LanguageID 0 gives German text, and any other value, including 1, gives English.
            Select Case m_LanguageID
                Case 0
                    Return "Hexa-/Dezimal Wandler"
                Case 1
                    Return "Hexa-/decimal converter"
                Case Else
                    Return "Hexa-/decimal converter"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            ' Replaces the default name for this instance only; nothing in the class reads m_Name
            ' besides this getter.
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned; no call in this class is bounded by it.
    ''' </summary>
    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout

        Get
            FB_Timeout = m_Timeout
        End Get

        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set

    End Property

#End Region

#Region "Property related functions: returning false (zero) when not implemented"
    ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            ' These platform flags are constants, unaffected by any state the host sets.
            FB_Available_in_CE = True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            FB_Available_in_Win32 = True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            FB_64BitNeeded = False
        End Get
    End Property


    ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            FB_GUI = False
        End Get
    End Property

    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored, so every index reads and writes the same stored object.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            FB_MainForm = m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' FB_Execute reads and writes through this reference on every call, so it must be set before
    ''' the first execution.
    ''' </summary>
    Property VDF() As IVDF Implements IFB.VDF        '- Zugriff auf VDF Daten
        Get
            VDF = m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Like DEBUG and VISAMVB below, this reference is only stored and handed back; the conversion
    ''' code never uses it.
    ''' </summary>
    Property CALROZO() As IVOK Implements IFB.CALROZO        '- Zugriff auf CALROZO Daten
        Get
            CALROZO = m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Property DEBUG() As IDEBUG Implements IFB.DEBUG        '- Zugriff auf DEBUG
        Get
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB        '- Zugriff auf Autoschließung
        Get
            VISAMVB = m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property


End Class
