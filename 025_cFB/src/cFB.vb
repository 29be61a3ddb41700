' Converts pulse counter readings into scaled amounts for a host-driven function block. Each
' FB_Execute call reads a total count, a factor, a measuring period, the current and last period
' counts and an offset through the VDF interface. It then writes the total, current and last
' amounts, a period and hourly forecast, a slot in a per-day array, and the seconds since the last
' reset. FB_Init must run first to copy the host's parameter descriptors into m_IN and m_Out, and
' VDF must be set before execution. Between calls the block keeps the previous current-period
' count to detect a counter reset and the time of that reset; the forecast, the array index and
' the elapsed-seconds output all depend on them.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec


Public Class cFB
    Implements IFB


    ''' <summary>
    ''' Host objects handed in through the VDF, DEBUG, CALROZO and VISAMVB properties; every read
    ''' and write in FB_Execute goes through m_VDF.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    'Variables
    Dim m_Timeout As Int32 = 1000   '#Change this value if the FB needs more time to run (e.g. for calculations). If the FB exceeds the timeout the user wont be able to do anything else until the timeout is reached. Therefore, only change if necessary.
    'This 1000 value is the default value, so if not necessary you do not need to adjust it

    Dim m_Modus As Int32 = 0        '#You always should keep this parameters
    Dim m_Error As Int32            '#You always should keep this parameters
    Dim m_Fehlerstring As String    '#You always should keep this parameters
    Dim m_BinNochDran As Boolean    '#You always should keep this parameters
    Dim Helper As Boolean           '#You always should keep this parameters


    Dim m_LanguageID As Integer     '#You always should keep this parameters
    Dim m_Condition As Integer      '#You always should keep this parameters
    Dim m_FB_RunningTime As Long    '#You always should keep this parameters
    Dim m_FB_NR As Integer          '#You always should keep this parameters


    'Object Pointer
    Dim m_IN(255) As IFB.PV_Struct      '#You always should keep this parameters
    Dim m_Out(255) As IFB.PV_Struct     '#You always should keep this parameters
    Dim m_Name As String = "CALLARO FB CounterConv"             '#You always should keep this parameters
    Dim m_IN_Parameter_Length As Integer = 6                 '#Amount of inputs 
    Dim m_Out_Parameter_Length As Integer = 7                '#Amount of outputs

    ''' <summary>
    ''' Set by FB_Init to 1 when the string "3.14" compares equal to the Double 3.14 under the
    ''' current culture, else 0; DezFormat picks its target separator from it.
    ''' </summary>
    Dim DezTrenZ As Int16 = 0
    ''' <summary>
    ''' Current-period count from the previous FB_Execute call; a new value below it counts as a
    ''' reset. It starts at 0, so the first call sees a reset only if the count read is negative.
    ''' </summary>
    Private letzterZählwert As Integer = 0
    ''' <summary>
    ''' Time at which a reset was seen. Until then it holds the default DateTime, whose minute and
    ''' second are 0, so elapsed times count from the top of the hour.
    ''' </summary>
    Private rücksetzZeit As DateTime
    ''' <summary>
    ''' Seconds into the running period at the moment of the reset, (minute * 60 + second) Mod
    ''' period, which getArrayIndex adds to shift slot boundaries.
    ''' </summary>
    Dim korrekturfaktor As Integer = 0
    ''' <summary>
    ''' Kept between calls: if input 6 has neither a constant nor a binding wider than 31 bits, the
    ''' previous value stays and is still added to the total.
    ''' </summary>
    Dim MengenOffset As Integer = 0

    Dim strMessageboxtext As String = ""

    ''' <summary>
    ''' Text of the last exception caught in FB_Execute, exposed through FB_ErrorText; a successful
    ''' run does not clear it.
    ''' </summary>
    Dim p_ErrorString As String = ""


    ''' <summary>
    ''' Trigger codes shared with the host; FB_ConditionMust reports FB_Sekuendlich from this list.
    ''' </summary>
    Private Enum Conditions As Int32

        FB_No_condition = 0
        FB_Zyklisch = 1 '   cyclic
        FB_VDF_BEDINGUNG = 2    'VDF_CONDITION
        FB_Sekuendlich = 3 'second trigger
        FB_Sekuendlich_10 = 4 'ten second trigger
        FB_Minütlich = 5 'minute trigger
        FB_Minütlich_5 = 6 'five minute trigger
        FB_Minütlich_10 = 7 'ten minute trigger
        FB_Minütlich_15 = 8 'quarter hourly
        FB_Stündlich = 9 'hourly
        FB_Tageswechsel = 10 'day trigger
        FB_TagesAbschluss = 11 'close of day
        FB_Wochenwechsel = 12 'week trigger
        FB_Monatswechsel = 13 'month trigger
        FB_Jahreswechsel = 14 'year trigger
        FB_Bildwechsel = 30 ' new screen
        FB_Startabgeschlossen = 31 'start completed 
        FB_Beenden = 32 '   'exiting
        FB_FehlerCALROZO = 33   'Error VAMOS
        FB_Feldeingabe = 34 ' VAMOS field input
        FB_LayerÄnderung = 35 'VAMOS layer change
        FB_LAST = 36

    End Enum

    Private Enum CategorieType As Int32

        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9

    End Enum
    ''' <summary>
    ''' Ordered like CategorieType, so an enum value indexes its name, as IN_Parameter_Description
    ''' does with converter.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    '#================================================================================================
    Private m_MainForm As Object

    ''' <summary>
    ''' Reads inputs from slots 1 to 6 of m_IN, computes every result, then writes outputs to slots
    ''' 1 to 7 of m_Out, each only when its descriptor's Anzahl is wide enough. Any exception, such
    ''' as a conversion overflow or a zero period reaching a Mod, lands in the catch, so outputs not
    ''' yet written keep their old values for this cycle.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute

        Try

            Dim i As Int32 = 1  'for Schleifen durchlauf 

            'LESEN INs

            Dim Nummer As Object
            Dim leseKostante As Object

            Dim eingang1 As UInt32 = 0
            Dim eingang2 As Single = 0
            ' Period used when input 3 has no constant and no 16-bit binding; values above 3600
            ' are capped below, but nothing sets a lower bound.
            Dim eingang3 As Int32 = 900
            Dim eingang4 As Int32 = 0
            Dim eingang5 As Int32 = 0

            Dim ausgang1 As UInt32 = 0
            Dim ausgang2 As Int16 = 0
            Dim ausgang3 As Int16 = 0
            Dim ausgang4 As Int16 = 0
            Dim ausgang5 As Int16 = 0
            Dim ausgang6 As Int32


            ' Leaves before any read or write while the pause flag reports -1.
            If FB_Paused = -1 Then Exit Function


            i = 1
            ' The total count has no constant path; without a 32-bit binding it stays 0.
            If m_IN(i).Anzahl = 32 Then eingang1 = CUInt(VDF.ReadDint(m_IN(i).GR, m_IN(i).PV))

            i = 2
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then ' Konstante belegt
                leseKostante = m_IN(i).Konstante
                ' Convert.ToSingle parses the constant text with the current culture; text that
                ' does not parse throws into the catch.
                eingang2 = Convert.ToSingle(leseKostante) 'einlesen der real Konstante 
            Else
                If m_IN(i).Anzahl = 32 Then eingang2 = VDF.ReadReal(m_IN(i).GR, m_IN(i).PV)
            End If

            i = 3
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then ' Konstante belegt
                leseKostante = m_IN(i).Konstante
                eingang3 = Convert.ToInt32(leseKostante) 'einlesen der int Konstante 
            Else
                If m_IN(i).Anzahl = 16 Then eingang3 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            End If
            If eingang3 > 3600 Then eingang3 = 3600 'Obergrenze des Messintervalls


            i = 4
            ' Any binding wider than 15 bits is read with ReadInt.
            If m_IN(i).Anzahl > 15 Then eingang4 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)

            i = 6 'Mengenoffset aus VDF lesen
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then ' Konstante belegt
                leseKostante = m_IN(i).Konstante
                MengenOffset = Convert.ToInt32(leseKostante) 'einlesen der Mengenoffset Konstante 
            Else
                ' A constant takes precedence over the binding, which is read only when wider than
                ' 31 bits.
                If m_IN(i).Anzahl > 31 Then MengenOffset = VDF.ReadDint(m_IN(i).GR, m_IN(i).PV)
            End If

            ' A falling current-period count marks a reset. Example: previous 40, now 3, seen at
            ' 00:00:07 with a 900 s period gives rücksetzZeit 00:00:07 and korrekturfaktor 7 Mod
            ' 900 = 7.
            If letzterZählwert > eingang4 Then
                rücksetzZeit = DateTime.Now ' Nach dem mitternächtigen Reset wird festgehalten, wann der erste Zykus nach der Rücksetzung stattfand
                korrekturfaktor = (rücksetzZeit.Minute() * 60 + rücksetzZeit.Second()) Mod eingang3 'Alle Mangen die nach einen Reset fälschlicherweise dem falschen Zeitslot zugeordet wurden müssen um die Zeit seit Reset korrigiert werden
            End If
            ' Stored after the comparison so the next call compares against this cycle's count.
            letzterZählwert = eingang4

            i = 5
            If m_IN(i).Anzahl = 16 Then eingang5 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)


            ' The UInt32 plus Integer sum is converted back to UInt32 on assignment, which throws
            ' if the offset makes it negative or the sum exceeds the UInt32 range.
            ausgang1 = getkWhGesamt(eingang2, eingang1) + MengenOffset
            ausgang2 = getLaufendeMenge(eingang2, eingang4)
            ausgang3 = getLetzteMenge(eingang2, eingang5)
            ' Nummer holds the Int16 forecast as an Object; it goes unchanged to output 4 and
            ' scaled to output 5.
            Nummer = getPrognose(eingang2, eingang4, eingang3)
            ' Scales the period forecast to one hour: 60 with a 900 s period gives 60 * 3600 / 900
            ' = 240, narrowed to Int16 on assignment.
            ausgang5 = Nummer * 3600 / eingang3
            ausgang6 = getArrayIndex(ausgang3, eingang3)

            '################################### Ausgangswerte ##############################################################

            i = 1
            ' Outputs are written in order 1 to 7; an exception in one write skips the rest.
            If m_Out(i).Anzahl > 31 Then Call VDF.WriteDint(m_Out(i).GR, m_Out(i).PV, ausgang1, 0)

            i = 2
            If m_Out(i).Anzahl > 15 Then Call VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, ausgang2, 0)

            i = 3
            If m_Out(i).Anzahl > 15 Then Call VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, ausgang3, 0)


            i = 4
            If m_Out(i).Anzahl > 15 Then Call VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, Nummer, 0)

            i = 5
            If m_Out(i).Anzahl > 15 Then Call VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, ausgang5, 0)

            'arraywert zuschreiben
            i = 6
            Dim ArrLen As Int32 = 0
            ' The array output needs a binding wider than 23 bits.
            If m_Out(i).Anzahl > 23 Then
                ArrLen = VDF.Array_Length(m_Out(i).GR, m_Out(i).PV)
                ' The slot is written only when the array length is greater than the index. A
                ' shorter array is left untouched. A 900 s period needs 24 * 3600 / 900 = 96
                ' entries.
                If ArrLen > ausgang6 Then
                    Call VDF.WriteArrayItem(m_Out(i).GR, m_Out(i).PV, ausgang6, ausgang3)
                End If
            End If

            i = 7
            If m_Out(i).Anzahl > 15 Then
                Dim jetzt As DateTime = DateTime.Now
                ' Difference of minute-and-second positions only, ignoring hours. Example: reset
                ' at 00:00:07 and now 00:15:07 gives 907 - 7 = 900; at 01:00:03 it gives 3 - 7 =
                ' -4.
                Dim dreckszeit As Integer = jetzt.Minute() * 60 + jetzt.Second() - rücksetzZeit.Minute() * 60 - rücksetzZeit.Second()
                ' Only values from 1 to 32766 are written, so zero or negative results leave the
                ' output unchanged.
                If dreckszeit < 32767 And dreckszeit > 0 Then Call VDF.WriteInt(m_Out(i).GR, m_Out(i).PV, dreckszeit, 0)
            End If

        Catch ex As Exception
            ' The function returns 0 in every path, including this one; only the error text
            ' records the failure.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Private Function getkWhGesamt(ByVal faktor As Single, ByVal ImpulszählerGesamt As UInt32) As UInt32
        Dim ausgang As UInt32 = 0
        ' The product is a Single, so very large totals lose precision before CUInt rounds; 1000
        ' pulses times 0.5 gives 500. A negative or oversized product makes CUInt throw.
        ausgang = CUInt((ImpulszählerGesamt * faktor))

        Return ausgang
    End Function

    Private Function getLaufendeMenge(ByVal faktor As Single, ByVal ImpulszählerAktuell As Int32) As Int16
        Dim ausgang As Int16 = 0

        ' The result must fit Int16: 2000 pulses times 20 gives 40000, which makes CShort throw
        ' and ends the run in FB_Execute's catch.
        ausgang = CShort((ImpulszählerAktuell * faktor))

        Return ausgang
    End Function

    Private Function getLetzteMenge(ByVal faktor As Single, ByVal ImpulszählerLetzte As Int32) As Int16
        Dim ausgang As Int16 = 0

        ' Same conversion as getLaufendeMenge, applied to the last period's count.
        ausgang = CShort((ImpulszählerLetzte * faktor))

        Return ausgang
    End Function

    Private Function getPrognose(ByVal faktor As Single, ByVal ImpulszählerAktuelle As Int32, ByVal Messintervall As Int32) As Int16
        'berechnung des anteiligen ablaufs des intervalls 
        Dim vergangeneZeit As Int32
        Dim berechtigungsFaktor As Double = 1
        Dim ausgang As Int16 = 0

        Dim heute As DateTime = DateTime.Now

        ' Uses only minute and second, so the value goes negative when the current position in the
        ' hour lies before the reset's.
        vergangeneZeit = heute.Minute() * 60 + heute.Second() - rücksetzZeit.Minute() * 60 - rücksetzZeit.Second()
        ' Below 0 and at a whole multiple of the period the factor stays 1, so the forecast
        ' equals the current amount. For example, 20 after 300 of 900 s gives 20 / 0.333 = 60.
        If vergangeneZeit Mod Messintervall > 0 Then
            berechtigungsFaktor = vergangeneZeit Mod Messintervall
            berechtigungsFaktor /= Messintervall

        End If

        ' Dividing by the elapsed fraction extrapolates to a full period; early in a period the
        ' fraction is small, so 20 after 10 of 900 s gives 1800, and larger results overflow
        ' CShort.
        ausgang = CShort(ImpulszählerAktuelle * faktor / berechtigungsFaktor)

        Return ausgang
    End Function

    ''' <summary>
    ''' Returns the day-array slot of the period that has just ended: the period index within the
    ''' hour, plus the hour times periods per hour, minus one. Example at 14:20:00 with 900 s and
    ''' korrekturfaktor 0: 1200 \ 900 = 1, then 14 * 4 + 1 - 1 = 56.
    ''' </summary>
    Private Function getArrayIndex(ByVal letzte15Menge As Int32, ByVal messintervall As Int32) As Object
        Dim ausgang As Int32 = 0

        Dim jetzt As DateTime = DateTime.Now
        Dim prozessStunde As Int32 = jetzt.Hour()
        Dim prozessMinute As Int32 = jetzt.Minute()
        Dim prozessSekunde As Int32 = jetzt.Second()
        'berechnung ob immernoch in letzter stunde
        prozessSekunde = prozessSekunde + prozessMinute * 60 + korrekturfaktor

        Dim prozessIntervall As Int32 = prozessSekunde \ messintervall
        ausgang = Math.Round(prozessStunde * 3600 / messintervall + prozessIntervall - 1)

        ' Before the first boundary of the day the result is -1 and wraps to the last slot; with
        ' 900 s, 00:05:00 gives 0 + 0 - 1 = -1 and becomes 24 * 4 - 1 = 95.
        If ausgang < 0 Then ausgang = Math.Round((3600 / messintervall) * 24 - 1)
        Return ausgang
    End Function

    ''' <summary>
    ''' Converts decimal separators to the one FB_Init detected: commas become points when DezTrenZ
    ''' is 1, points become commas otherwise, so with 0 "1.5" becomes "1,5". Text containing neither
    ''' separator is returned unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String

        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If
    End Function

    '#Error Message for Program
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    '#Pause Procedure
    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    '#Init Procedure
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        'Paremeterliste einlesen Alle Benötigten IN Parameter übertragen
        For i As Integer = 0 To IN_P.Length - 1
            ' Copies each descriptor to the same index in a 256-slot buffer; more than 256 entries
            ' throw IndexOutOfRangeException, and slots not passed keep their earlier contents.
            m_IN(i) = IN_P(i)
        Next
        'Paremeterliste einlesen Alle Benötigten OUT Parameter übertragen
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        Dim testzahl As Double = 3.14
        ' The string is converted to Double with the current culture before comparing, so the
        ' result follows the system's decimal separator.
        If "3.14" = testzahl Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If
    End Sub

    '#Close
    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    '#Reset
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    '#Execute
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    '#Vendor
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    '#Copyright
    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2018 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    '#Version
    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    '#FB Creation Date
    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2018.10.08"
        End Get
    End Property

    '#Licensed/unlimited Version - 1 = Licensed 0 = Unlimited
    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the Asc codes of all characters, takes the square root and assigns it to an Integer,
    ''' which rounds. Example "AB": 65 + 66 = 131, root about 11.45, result "11". Empty input
    ''' returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC

        If t.Length = 0 Then Return ""
        Dim c As Integer
        For i As Integer = 0 To t.Length - 1
            c = c + Asc(t.Substring(i, 1))
        Next
        c = Math.Sqrt(c)
        Return c.ToString
    End Function

    '#RunningTime
    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    '#IN Parameter
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            ' Index n describes m_IN slot n + 1 as read in FB_Execute, so 0 is the total count and
            ' 5 the offset; widths match the Anzahl checks there.
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1
                    Return "REAL"
                Case 2, 3, 4
                    Return "INT"
                Case 5
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1, 2, 3, 4, 5
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get


            Select Case Index
                ' Index -1 asks for the block's category rather than an input.
                Case -1
                    Return Categories(CategorieType.converter)
                Case 0
                    Return "sum count"
                Case 1
                    Return "factor"
                Case 2
                    Return "sec.meas. period"
                Case 3
                    Return "act.period count"
                Case 4
                    Return "last period count"
                Case 5
                    Return "amount offset"
                Case Else
                    Return ""
            End Select

        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    '#OUT Parameter

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get

            ' Case Else is empty and falls through to the final Return, so indexes outside 0 to 6
            ' report BIT; index n describes m_Out slot n + 1.
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1, 2, 3, 4
                    Return "INT"
                Case 5
                    Return "ARRAY of INT"
                Case 6
                    Return "INT"
                Case Else

            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "total amount"
                Case 1
                    Return "act.period amount"
                Case 2
                    Return "last period amount"
                Case 3
                    Return "period forecast"
                Case 4
                    Return "1h forecast"
                Case 5
                    Return "period / 24h"
                Case 6
                    Return "period sec."
                Case Else
                    Return ""
            End Select

        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length

        End Get
    End Property

    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Sekuendlich
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Language 0 gives the German text; 1 and any other value give the English one.
            Select Case m_LanguageID
                Case 0 ' Deutsch
                    Return "Zählerdaten Umwandler"

                Case 1 ' Englisch
                    Return "counter conversion"
                Case Else
                    Return "counter conversion"
            End Select

        End Get
    End Property

    Public Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            Return m_Name

        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property


    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal value As Integer)
            m_Timeout = value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        ' Shows if the FB runs in Visam CE
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            Return True ' Shows if the FB runs in Visam VB
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get 'Shows if the FB is running on a x86 or x64 system
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            Return False 'Shows if the FB has a GUI - Default is True
        End Get
    End Property

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reads and writes through this object; any read or write while it is Nothing
    ''' throws into the catch and ends up in FB_ErrorText.
    ''' </summary>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As Visam.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Visam.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As Visam.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
