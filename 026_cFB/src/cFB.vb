' Computes how many days remain until one or two service dates and raises warning and overdue
' flags for each, as a function block behind the IFB interface. The host is expected to assign
' VDF, then call FB_Init to copy the parameter slots into m_IN and m_Out, and then call the
' parameterless FB_Execute, which FB_ConditionMust asks to be run once a minute. FB_Execute reads
' eight integer inputs from m_IN, each either a literal constant or a VDF process value. It writes
' remaining days, flag bits and an error code through VDF into the slots held in m_Out. The
' remaining members report fixed metadata, such as parameter counts, types, descriptions, category
' and platform flags, which the host uses to present and wire the block.
Imports FB_Interfaces.Lannetec
Imports System.Math

Public Class cFB
    Implements IFB

    'Deklaration der Variablen
    Private m_VDF As FB_Interfaces.Lannetec.IVDF                               'muss immer an dieser Stelle stehen
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG                           'muss immer an dieser Stelle stehen
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK                               'muss immer an dieser Stelle stehen
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB                       'muss immer an dieser Stelle stehen
    Private m_Timeout As Integer = 1000                                     'muss immer an dieser Stelle stehen
    Private m_Modus As Integer = 0
    Private m_Error As Integer                                              'muss immer an dieser Stelle stehen (IErrorMsg)
    Private m_Fehlerstring As String                                        'muss immer an dieser Stelle stehen (IErrorMsg)
    Private m_BinNochDran As Boolean                                        'muss immer an dieser Stelle stehen (Für Threads)
    Private Helper As Boolean                                               'muss immer an dieser Stelle stehen (Helper für IErrorMsg)
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long                                        'muss immer an dieser Stelle stehen (Funktionsbaustein-Laufzeit)
    Private m_FB_NR As Integer                                              'muss immer an dieser Stelle stehen (FB-Nummer)

    Private p_ErrorString As String = ""                                    'kann optional verwendet werden (IErrorMsg)

    ''' <summary>
    ''' Slot tables of 256 entries each, filled by FB_Init and read by FB_Execute; a slot supplies
    ''' Konstante, GR, PV and Offset, and FB_Execute uses input slots 1 to 8 and output slots 1 to
    ''' 7, leaving slot 0 untouched.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Service Indicator"
    ''' <summary>
    ''' These counts match the described parameters: eight inputs (description indexes 0 to 7) and
    ''' seven outputs (description indexes 0 to 6).
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 8
    Private m_Out_Parameter_Length As Integer = 7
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
    ''' Indexed with CategorieType values, so the array must list the names in the same order as the
    ''' enum; CategorieType.timer is 7 and selects "timer".
    ''' </summary>
    Private Categories As String() = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    'kann mit oder ohne Variable aufgerufen werden (wird einmal aufgerufen nachdem FB_Init aufgerufen wurde)
    Private m_MainForm As Object

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Copies the caller's slots element by element into the fixed 256-entry arrays, so later
    ''' changes to the caller's array do not show up here; an IN_P or Out_P longer than 256 raises
    ''' an index-out-of-range exception, and shorter arrays leave the remaining slots as they were.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub
    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function
    ''' <summary>
    ''' Runs one evaluation: it resolves the eight inputs, clears the error output, works out the
    ''' day differences from today's date and sets the warning and exceeded bits, with service 2
    ''' handled only when its date is not all zeros.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Try
            If Me.FB_Paused = -1 Then
                Exit Function
            End If

            Dim Day1 As Integer = 0
            Dim Month1 As Integer = 0
            Dim Year1 As Integer = 0
            Dim WarningTime1 As Integer = 0
            Dim Day2 As Integer = 0
            Dim Month2 As Integer = 0
            Dim Year2 As Integer = 0
            Dim WarningTime2 As Integer = 0
            Dim Error1 As Integer = 0

            ' A non-empty Konstante string takes precedence and is converted with CType, so a
            ' non-numeric text throws and lands in the general catch; otherwise the value is read
            ' live from the VDF address GR/PV. The same pattern repeats for inputs 2 to 8.
            If Not m_IN(1).Konstante Is Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
                Day1 = CType(m_IN(1).Konstante, Integer)
            Else
                Day1 = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
            End If
            If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                Month1 = CType(m_IN(2).Konstante, Integer)
            Else
                Month1 = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
            End If
            If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                Year1 = CType(m_IN(3).Konstante, Integer)
            Else
                Year1 = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
            End If
            If Not m_IN(4).Konstante Is Nothing AndAlso m_IN(4).Konstante.Length > 0 Then
                WarningTime1 = CType(m_IN(4).Konstante, Integer)
            Else
                WarningTime1 = VDF.ReadInt(m_IN(4).GR, m_IN(4).PV)
            End If
            If Not m_IN(5).Konstante Is Nothing AndAlso m_IN(5).Konstante.Length > 0 Then
                Day2 = CType(m_IN(5).Konstante, Integer)
            Else
                Day2 = VDF.ReadInt(m_IN(5).GR, m_IN(5).PV)
            End If
            If Not m_IN(6).Konstante Is Nothing AndAlso m_IN(6).Konstante.Length > 0 Then
                Month2 = CType(m_IN(6).Konstante, Integer)
            Else
                Month2 = VDF.ReadInt(m_IN(6).GR, m_IN(6).PV)
            End If
            If Not m_IN(7).Konstante Is Nothing AndAlso m_IN(7).Konstante.Length > 0 Then
                Year2 = CType(m_IN(7).Konstante, Integer)
            Else
                Year2 = VDF.ReadInt(m_IN(7).GR, m_IN(7).PV)
            End If
            If Not m_IN(8).Konstante Is Nothing AndAlso m_IN(8).Konstante.Length > 0 Then
                WarningTime2 = CType(m_IN(8).Konstante, Integer)
            Else
                WarningTime2 = VDF.ReadInt(m_IN(8).GR, m_IN(8).PV)
            End If


            ' The error output is cleared on every run before any date is built, so it reads 1
            ' only if this run failed.
            VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, Error1)
            ' Today's date at midnight is the reference, so each subtraction below yields whole
            ' calendar days regardless of the current time of day.
            Dim zavtra As New DateTime(Now.Year, Now.Month, Now.Day)
            Dim days As Integer = 0
            ' Day, month and year of service 2 all zero means service 2 is not configured; days
            ' then stays 0, and that 0 is still written to output 4.
            If Year2 = 0 And Month2 = 0 And Day2 = 0 Then
            Else
                ' This date is built before the service 1 date, so an impossible service 2 date
                ' (for example month 13) throws ArgumentOutOfRangeException before any service 1
                ' output is written in this run.
                Dim uebermorgen As New DateTime(Year2, Month2, Day2)
                Dim Timespan = uebermorgen - zavtra
                days = Timespan.Days
            End If

            ' Example: today is the 10th and service 1 is the 15th of the same month, so
            ' remainingDays1 = 5; a date in the past gives a negative count, which is written as
            ' is.
            Dim Service1date As New DateTime(Year1, Month1, Day1)
            Dim date1 = Service1date - zavtra
            Dim remainingDays1 As Integer = CInt(date1.Days)
            VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, remainingDays1)
            VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, days)
            ' The warning bit is set only when the remaining days lie strictly between 0 and the
            ' warning time. With 5 remaining days and a warning time of 7, the bit is 1; with 7
            ' remaining days it is 0, and with 0 remaining days it is also 0.
            If remainingDays1 < WarningTime1 And remainingDays1 > 0 Then
                'WarningTime1 Service 1
                VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1)
            Else
                VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0)
            End If
            ' The exceeded bit already counts the due day itself as exceeded, since 0 remaining
            ' days satisfies <= 0, so the warning and exceeded bits are never both 1.
            If remainingDays1 <= 0 Then
                'TimeExceeded1
                VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1)
            Else
                VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0)
            End If


            ' With service 2 unconfigured, the run ends here and outputs 5 and 6 are not written,
            ' so they keep whatever values they held before.
            If Year2 = 0 And Month2 = 0 And Day2 = 0 Then
                Exit Function
            End If
            ' Same rule as service 1: warning only for 0 < days < WarningTime2, and days <= 0
            ' counts as exceeded.
            If days < WarningTime2 And days > 0 Then
                'WarningTime2
                VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 1)
            Else
                VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 0)
            End If
            If days <= 0 Then
                'TimeExceeded2
                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1)
            Else
                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 0)
            End If


        Catch f1 As ArgumentOutOfRangeException
            ' Raised when DateTime receives an impossible day, month or year. Only the error
            ' output is set and FB_ErrorText is left unchanged; outputs written earlier in this
            ' run keep their new values.
            Dim Error1 As Integer = 1
            VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, Error1)
        Catch ex As Exception
            ' Any other failure is reported through FB_ErrorText. The error output is only written
            ' when VDF is assigned, because with VDF unassigned the host interface itself is the
            ' cause.
            p_ErrorString = ex.Message
            If Not VDF Is Nothing Then VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, 1)
        End Try

    End Function
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function
    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2021 Example GmbH. www.vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2021.2.26"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes of the text, then takes the square root and rounds it with CInt
    ''' before returning it as text; an empty input returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        'CRC Prüfsummen-Berechnung (Diese muss in allen Funktionsbausteinen gleich ausgeführt werden)
        Dim check As Integer
        If t.Length = 0 Then Return ""
        For i As Integer = 0 To t.Length - 1
            check += Asc(t.Substring(i, 1))
        Next
        ' Example: "AB" gives 65 + 66 = 131, the square root is about 11.45, and the result is
        ' "11". CInt rounds halves to even.
        check = CInt(Math.Sqrt(CDbl(check)))
        Return check.ToString
    End Function
    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Every input index, including those beyond the eight used ones, reports "INT", which matches
    ''' the integer reads in FB_Execute.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 1
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 2
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 3
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 4
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 5
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 6
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 7
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' The first three inputs (service 1 day, month and year) report 2 and every other index
    ''' reports 0; the host gives these numbers their meaning.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    'return oblikatorisch or not oblikatorisch
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case 6
                    Return 0
                Case 7
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 does not denote a parameter; it returns the block's category name, here
                ' "timer" through the shared enum/array order.
                Case -1
                    'return the categorie
                    Return Categories(CategorieType.timer)
                ' Description index n names the value that FB_Execute reads from m_IN(n + 1), so
                ' index 0 corresponds to the service 1 day in slot 1.
                Case 0
                    Return "Service1 day"
                Case 1
                    Return "Service1 month"
                Case 2
                    Return "Service1 year"
                Case 3
                    Return "warning time 1 (days)"
                Case 4
                    Return "Service2 day"
                Case 5
                    Return "Service2 month"
                Case 6
                    Return "Service2 year"
                Case 7
                    Return "warning time 2 (days)"
                Case Else
                    Return "Value"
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
            ' Type reported per output index; indexes 7 and above fall to "DINT".
            Select Case Index
                Case 0
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 1
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "BIT"
                Case 2
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "BIT"
                Case 3
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case 4
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "BIT"
                Case 5
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "BIT"
                Case 6
                    'return the CALLARO DataType; normally you need only the categorie
                    Return "INT"
                Case Else
                    Return "DINT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            ' Description index n names the value that FB_Execute writes to m_Out(n + 1). Index 0
            ' is the remaining days in slot 1, and index 6 is the error code in slot 7.
            Select Case Index
                Case 0
                    Return "remaining days service1"
                Case 1
                    Return "warning time service1"
                Case 2
                    Return "time exceeded service1"
                Case 3
                    Return "remaining days service2"
                Case 4
                    Return "warning time service2"
                Case 5
                    Return "time exceeded service2"
                Case 6
                    Return "error"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            ' Every output index reports 0.
            Select Case Index
                Case 0
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 1
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 2
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 3
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 4
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 5
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 6
                    'return oblikatorisch or not oblikatorisch
                    Return 0
                Case 7
                    'return oblikatorisch or not oblikatorisch
                    Return 0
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
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' Values count up from 0 until FB_Bildwechsel, which is pinned at 30, and the members after it
    ''' continue at 31 and upward; FB_Minütlich therefore has the value 5.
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
    ''' Returns 5, the minute condition, which asks the host to run FB_Execute once per minute so
    ''' the day counts and flags follow the date change within a minute.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            'minütlich abfrage
            Return Conditions.FB_Minütlich
        End Get
    End Property
    Public Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            'Language = 0 => German
            'Language = else => English
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            ' Only LanguageID 0 yields the German text, and every other ID, including unexpected
            ' ones, falls back to English.
            Select Case m_LanguageID
                Case 0
                    'German
                    Return "Wartungsanzeige"
                Case 1
                    'English
                    Return "Service indicator"
                Case Else
                    'English
                    Return "Service indicator"
            End Select
        End Get
    End Property
    Public Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Public Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return False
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
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned before FB_Execute runs, because every input read and every output write
    ''' goes through this interface.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
    ''' <summary>
    ''' Reports that the block has no user interface of its own.
    ''' </summary>
    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
End Class
