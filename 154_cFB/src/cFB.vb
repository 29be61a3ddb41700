Imports FB_Interfaces.Lannetec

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

    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB Temp_Celsius INT"
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 16

    ' zu bearbeitende Konstante in cFB

    Dim DezTrenZ As Short = 0
    ''' <summary>
    ''' Seventeen slots so that Inx 2..16 can index directly; slots 0 and 1 stay unused.
    ''' </summary>
    Dim OutWertSpeicher(16) As Integer
    Dim AusgStatus As Boolean
    Dim strMessageboxtext As String = ""

    Dim p_ErrorString As String = ""
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get

        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Mode 0 passes Celsius through, 2 is Kelvin, any other value is Fahrenheit. The value
    ''' persists between cycles.
    ''' </summary>
    Dim Modus As Short = 0
    Dim Inx As Short

    Dim AktEingWert As Integer
    Dim AktAusgWert As Integer

    Dim MilliSeconds_offset As Integer
    Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return VThreadApi.notThreaded
        End Get
    End Property

    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For i As Integer = 0 To IN_P.Length - 1
            ' An array longer than 256 entries throws IndexOutOfRangeException.
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        ' Only if not paused/stopped/active and so on already
        'Testen auf "kein Thread laufend" funt. nicht
        Try

            ' The FB_Paused getter is empty and returns 0, so this branch is skipped only if
            ' TBlockCmd.Pause equals 0.
            If FB_Paused <> TBlockCmd.Pause Then

                'Hinweis
                'Wenn der Modus 1 = Fahrenheit, Modus 2 = Kelvin im FB übernommen wird ist er hier ein Klassenmodul und global, wäre ein Problem
                'Wenn der Modus 0 ist, soll der Modus aus der ersten Konstante oder aus dem ersten Eingang ausgelesen werden

                Dim ModusEingang As Object = 1
                ' A non-empty constant on parameter 1 takes precedence over the input. If neither
                ' the constant nor an input of at least 8 bits is there, Modus keeps its value
                ' from the previous cycle.
                If (m_IN(CInt(ModusEingang)).Konstante IsNot Nothing AndAlso m_IN(ModusEingang).Konstante.Length > 0) Then
                    ' The constant text is converted to Short. Text that is not a number throws,
                    ' and the whole cycle ends in the catch block without touching any pair.
                    Modus = m_IN(ModusEingang).Konstante
                ElseIf m_IN(ModusEingang).Anzahl > 7 Then
                    Modus = VDF.ReadBitB(m_IN(ModusEingang).GR, m_IN(ModusEingang).PV, m_IN(ModusEingang).Offset, 8)
                End If

                'die Eingangs- und Ausgabewerte werden analysiert, ermittelt, berechnet, zur Anpassung abgeändert, vergleichbar gemacht

                ' die For- Next- Schleife muss eigentlich von 0 bis 16 gehen, der Eingang EN ist aber unbrauchbar und wird daher hier nicht benötigt

                For Inx = 2 To 16 Step 1
                    ' Only pairs whose input and output are both 16 bits wide are synchronised.
                    ' Index 1 is excluded because it carries the mode on the input side and the
                    ' bit written below on the output side.
                    If m_IN(Inx).Anzahl = 16 And m_Out(Inx).Anzahl = 16 Then

                        AktEingWert = vdf.ReadInt(m_IN(Inx).GR, m_IN(Inx).PV)
                        If Modus = 0 Then
                            AktAusgWert = vdf.ReadInt(m_Out(Inx).GR, m_Out(Inx).PV)
                        ElseIf Modus = 2 Then
                            AktAusgWert = vdf.ReadInt(m_Out(Inx).GR, m_Out(Inx).PV)
                            ' CShort rounds half to even and throws OverflowException outside
                            ' -32768..32767. That exception aborts the remaining pairs for this
                            ' cycle. Example: 20 + 273.15 = 293.15 gives 293.
                            AktAusgWert = CShort(AktAusgWert + 273.15) ' Temperatur in Kelvin
                        Else
                            AktAusgWert = vdf.ReadInt(m_Out(Inx).GR, m_Out(Inx).PV)
                            AktAusgWert = CShort(1.8 * AktAusgWert + (32)) ' Temperatur in Fahrenheit
                        End If

                        'wenn DOH Feld bearbeitet, DOH sagen, dass Wert geändert wurde
                        If AktEingWert <> AktAusgWert Then

                            ' wenn AktAusgWert im Feld noch nicht angekommen ( im Speicher wird der Wert vom letzten Ausgang gerechnet), dann dahin schreiben
                            If AktAusgWert <> OutWertSpeicher(Inx) Then

                                'hier wird der Ausgang in die Visu geschrieben. Die Ausgangsvariable wird immer nachgeführt
                                vdf.WriteInt(m_IN(Inx).GR, m_IN(Inx).PV, AktAusgWert, 0)
                                ' The memory starts at zero. On the first cycle, a pair whose
                                ' converted value is 0 counts as already written, and the input
                                ' value is taken over instead.
                                OutWertSpeicher(Inx) = AktAusgWert
                                ' gleicht Änderungen ab, nicht ankommende Änderungen im Feld misachten
                            Else
                                ' The memory holds the input as entered, in the unit of the
                                ' forward conversion above, so a later input change is taken.
                                OutWertSpeicher(Inx) = AktEingWert
                                ' Reverse conversion as the forward one above: Kelvin for mode 2,
                                ' Fahrenheit for every mode but 0. Example: 70 °F gives (70
                                ' - 32) * 5 / 9 = 21.11, which rounds to 21. On the next cycle the
                                ' forward conversion of 21 is 69.8, i.e. 70.
                                If Modus <> 0 And Modus <> 2 Then AktEingWert = CShort((AktEingWert - 32) * 5 / 9) ' Fahrenheit, deshalb Scale etwas anders als bei °C
                                If Modus = 2 Then AktEingWert = CShort((AktEingWert - 273.15)) ' kelvin
                                vdf.WriteInt(m_Out(Inx).GR, m_Out(Inx).PV, AktEingWert, 0)
                            End If
                        End If
                    End If

                Next

                ' This bit is written only after all pairs were handled without an exception, and
                ' only when output 1 is a single bit.
                If m_Out(1).Anzahl = 1 Then vdf.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)

            End If

        Catch ex As Exception
            ' The text is never cleared on a later successful cycle. The function has no Return
            ' and always yields 0.
            p_ErrorString = ex.ToString
        End Try

    End Function


    'LocalTime holen  (Compact Framework) 
    Private Sub InitMilliSeconds()
        ' A Static local runs once per instance. It is set before the platform check, so other
        ' platforms also return immediately on later calls.
        Static Helper As Boolean

        If Helper Then Exit Sub
        Helper = True
        If (Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Dim i As Integer = 0
            Dim j As Integer = 0

            ' Busy-waits up to one second until the second changes. The tick counter modulo 1000
            ' at that moment marks the start of a second.
            i = Now.Second
            j = i
            While j = i
                j = Now.Second
            End While
            MilliSeconds_offset = Environment.TickCount Mod 1000
            ' TickCount goes negative after wrapping, and Mod then yields a negative remainder.
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
        End If
    End Sub
    Private Function Milliseconds() As Integer
        ' Rückgabe Millisekunden
        Dim tickMs As Integer = (Environment.TickCount Mod 1000)
        If tickMs < 0 Then tickMs += 1000
        Dim Ret As Integer
        ' Example: offset 400, tick part 650 gives 250; tick part 100 gives 1000 + 100 - 400 =
        ' 700. Equal values give 0.
        If tickMs >= MilliSeconds_offset Then
            Ret = tickMs - MilliSeconds_offset
        Else
            Ret = 1000 + tickMs - MilliSeconds_offset
        End If

        If Ret < 0 Then Ret = 0
        If Ret > 999 Then Ret = 999

        Return Ret
    End Function
    Public Function GetNow() As Date
        If (Environment.OSVersion.Platform = PlatformID.WinCE) Then
            InitMilliSeconds()
            Dim retDate As Date = Date.Now
            retDate = retDate.AddMilliseconds(Milliseconds())
            Return retDate
        Else
            Return Date.Now
        End If
    End Function

    Public Function DezFormat(strEingang As String) As String


        ' A null or empty string makes InStr return 0 and is returned unchanged. Example with
        ' DezTrenZ = 1: "1,5" becomes "1.5".
        If (InStr(1, strEingang, ".") > 0) Or (InStr(1, strEingang, ",") > 0) Then

            If DezTrenZ = 1 Then DezFormat = strEingang.Replace(",", ".") Else DezFormat = strEingang.Replace(".", ",")
        Else

            DezFormat = strEingang

        End If


    End Function


    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

#Region "Properties"

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "John Sample"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property
    ' This is the function for the validity check
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Public Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        ' Null is not handled here and throws on Length.
        If t.Length = 0 Then Return ""

        Dim chksum As Integer = 0
        Dim i As Integer
        For i = 0 To t.Length - 1
            ' The sum does not depend on character order, so anagrams give the same result.
            chksum = chksum + Asc(t.Substring(i, 1))
        Next
        ' The square root is rounded to Integer, half to even. Example: "AB" gives 65 + 66 = 131,
        ' and sqrt(131) = 11.45 gives "11".
        chksum = Math.Sqrt(chksum)
        Return chksum.ToString
    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index

                Case 0
                    Return "BYTE"
                Case 1 To 15
                    Return "INT"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    ' False converts to 0, the same value the outputs return for unlisted indices.
                    Return False
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' CategorieType.converter is 4 and indexes the string "converter". The enum
                    ' order must match the array order.
                    Return Categories(CategorieType.converter)
                Case 0
                    Return "mode"
                Case 1 To 15
                    Return "T " & Index.ToString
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

                Case 0
                    Return "BIT"
                Case 1 To 15
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "done neg."
                Case 1 To 15
                    Return "°C " & Index.ToString
                Case Else
                    Return ""
            End Select
        End Get

    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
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
            ' True converted to Integer is -1.
            Return True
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

    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case FB_Interfaces.Lannetec.FBLanguage.German : Return "Temperatur Celsius INT"
                Case FB_Interfaces.Lannetec.FBLanguage.English_US : Return "Temperature celsius INT"
                Case Else : Return "Temperature celsius INT"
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
    Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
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
    Private Enum Conditions

        FB_No_condition


        ' cyclic
        FB_Zyklisch ' cyclic
        FB_VDF_BEDINGUNG ' VDF_condition
        FB_Sekuendlich ' once per second
        FB_Sekuendlich_10 ' every 10 seconds
        FB_Minütlich ' once per minute
        FB_Minütlich_5 ' every 5 minutes
        FB_Minütlich_10 ' every 10 minutes
        FB_Minütlich_15 ' every 15 minutes
        FB_Stündlich ' once per hour
        FB_Tageswechsel ' change day
        FB_TagesAbschluss ' end of day
        FB_Wochenwechsel ' change week
        FB_Monatswechsel ' change month
        FB_Jahreswechsel ' change year

        ' system events
        FB_Bildwechsel = &H1E ' change image
        ''' <summary>
        ''' Values continue from 30: this is 31, FB_LAST is 36. The cyclic values above run 0 to 14.
        ''' </summary>
        FB_Startabgeschlossen ' start closed
        FB_Beenden ' end
        FB_FehlerCALROZO 'Error CALROZO

        'Accepted
        FB_Feldeingabe 'Accepted
        'Changed Value
        FB_LayerÄnderung 'Changed Value
        FB_LAST

    End Enum

    Private m_MainForm As Object
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal value As Object)
            m_MainForm = value
        End Set
    End Property

    ' This property indicates if this FB is available in the CE run time environment
    Public ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ' This property indicates if this FB is available in the Win32 run time
    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ' This property checks if this FB need a 64 Bit OS
    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ' This property checks if this FB must run with the GUI externals
    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False

        End Get
    End Property

#End Region

#Region "Objects"
    ' Gives access to the VDF interface
    Public Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(value As IVDF)
            m_VDF = value
        End Set
    End Property

    ' Gives access to the CALROZO interface
    Public Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(value As IVOK)
            m_CALROZO = value
        End Set
    End Property

    ' needed for the none guifb
    Public Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    ' needed for the none guifb
    Public Property VISAMVB As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property
#End Region

End Class
