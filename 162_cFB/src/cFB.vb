' Maps up to fifteen length slots between the host's input and output process values, using a
' per-call mode that picks a scale factor. The host supplies the parameter layout through FB_Init
' and the VDF object through its property, then calls the parameterless FB_Execute. FB_Execute
' reads each slot pair, scales the output back into input units and compares both values. It
' writes to whichever side has not changed since the last call, and OutWertSpeicher remembers the
' last value per slot. The remaining members answer the host's metadata queries, and GetNow adds a
' millisecond part to DateTime.Now on Windows CE.
Imports System.Math
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB


#Region "Init"
    ''' <summary>
    ''' Every read and write in FB_Execute goes through this object, so it must be set through the
    ''' VDF property before the first execution; otherwise the call throws and the exception text
    ''' ends up in FB_ErrorText.
    ''' </summary>
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Initial value returned by FB_Timeout until the host sets another.
    ''' </summary>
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
    ''' Both arrays hold 256 slots; FB_Init copies into the same indices, so a host array longer
    ''' than 256 entries makes FB_Init throw.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    ''' <summary>
    ''' Returned and replaced through FB_Name.
    ''' </summary>
    Private m_Name As String = "CALLARO FB Length_mm REAL"
    ''' <summary>
    ''' Matches the index range 0 to 15 answered by the IN_Parameter_* and Out_Parameter_*
    ''' properties.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 16


    Dim DezTrenZ As Short = 0
    ''' <summary>
    ''' Seventeen entries so that the slot indices 2 to 16 used in FB_Execute fit; each holds the
    ''' last value seen for its slot, in input units, and starts at 0.
    ''' </summary>
    Private OutWertSpeicher(16) As Single
    Dim AusgStatus As Boolean
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Being a field, the mode survives between calls, so a call that finds neither a constant nor
    ''' an 8-bit source keeps the previous mode.
    ''' </summary>
    Private Modus As Short = 0
    ''' <summary>
    ''' Loop index for FB_Execute, kept as a field together with the current input and scaled output
    ''' values.
    ''' </summary>
    Private Inx As Short
    Private AktEingWert As Single
    Private AktAusgWert As Single
#End Region

#Region "Property FB Interface definitions"

    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; a later successful run does not
    ''' clear it.
    ''' </summary>
    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    'Unterschiedliche Kategorien
    Private Enum CategorieType
        ''' <summary>
        ''' Members are numbered from 0 in this order, so each value equals the index of the same
        ''' word in Categories.
        ''' </summary>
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

    'Liste aller möglichen FB Aufrufbedingungen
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
        ''' <summary>
        ''' The explicit 30 restarts the numbering, so the members after it take 31 upward.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST

    End Enum

    ''' <summary>
    ''' Indexed like CategorieType; IN_Parameter_Description returns entry 4, "converter", for index
    ''' -1.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", _
                       "impulse_signal_gen", "management_ratios", "timer", "control", _
                       "handling_input_ass"}

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Always reports 0.
    ''' </summary>
    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each host entry into the slot of the same index, one array at a time; slots beyond
    ''' the host arrays keep their earlier contents, and Bedingung is not used.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        Dim j As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next


    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
#End Region

#Region "Ausführen des FB's mit Fehlerbehandlung"
    ''' <summary>
    ''' Returns 0 in every path, because nothing assigns the result; failures show up only in
    ''' FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try
            '-- Check known pause state - exit if paused
            If (FB_Paused = -1) Then GoTo Ende
            '********Ausführen des FB's***************
            Dim M As Object = 1
            ' A non-empty constant takes priority and is converted with CType, so non-numeric text
            ' throws and is caught below. Without a constant, 8 bits are read from the process
            ' value, provided it has more than 7.
            If m_IN(M).Konstante IsNot Nothing AndAlso m_IN(M).Konstante.Length > 0 Then
                Modus = CType(m_IN(M).Konstante, Short)
            Else
                If m_IN(M).Anzahl > 7 Then
                    Modus = VDF.ReadBitB(m_IN(M).GR, m_IN(M).PV, m_IN(M).Offset, 8)
                End If
            End If
            ' Slot 1 carries the mode, so the length pairs run from 2 to 16.
            For Inx = 2 To 16
                ' A slot is processed only when its input and its output both report an Anzahl of
                ' 32; other slots are skipped without touching OutWertSpeicher.
                If m_IN(Inx).Anzahl = 32 And m_Out(Inx).Anzahl = 32 Then
                    AktEingWert = VDF.ReadReal(m_IN(Inx).GR, m_IN(Inx).PV)
                    ' The output is divided back into input units: mode 0 keeps it as is, 2
                    ' divides by 304.8, 3 by 914.4, and every other mode, 1 included, by 25.4.
                    If Modus = 0 Then
                        AktAusgWert = VDF.ReadReal(m_Out(Inx).GR, m_Out(Inx).PV)
                    ElseIf Modus = 2 Then
                        AktAusgWert = VDF.ReadReal(m_Out(Inx).GR, m_Out(Inx).PV)
                        AktAusgWert = AktAusgWert / 304.8
                    ElseIf Modus = 3 Then
                        AktAusgWert = VDF.ReadReal(m_Out(Inx).GR, m_Out(Inx).PV)
                        AktAusgWert = AktAusgWert / 914.4
                    Else
                        AktAusgWert = VDF.ReadReal(m_Out(Inx).GR, m_Out(Inx).PV)
                        AktAusgWert = AktAusgWert / 25.4
                    End If
                    ' Equal values mean the pair is already in step, and nothing is written.
                    If AktEingWert <> AktAusgWert Then
                        ' If the scaled output differs from the stored value, the output side
                        ' changed, so it is copied to the input. Example in mode 2: an output of
                        ' 609.6 gives 2.0, which is written to the input and stored.
                        If AktAusgWert <> OutWertSpeicher(Inx) Then
                            VDF.WriteReal(m_IN(Inx).GR, m_IN(Inx).PV, AktAusgWert, 0)
                            OutWertSpeicher(Inx) = AktAusgWert
                        Else
                            ' Otherwise the input side changed: it is stored unscaled, multiplied
                            ' by the mode's factor and written to the output, so the next call
                            ' finds both sides equal.
                            OutWertSpeicher(Inx) = AktEingWert
                            ' Example for mode 2: an input of 3 gives 3 * 304.8 = 914.4 mm. Mode
                            ' 0 is written unscaled.
                            If Modus <> 0 And Modus <> 2 And Modus <> 3 Then AktEingWert = AktEingWert * 25.4
                            If Modus = 2 Then AktEingWert = AktEingWert * 304.8
                            If Modus = 3 Then AktEingWert = AktEingWert * 914.4
                            VDF.WriteReal(m_Out(Inx).GR, m_Out(Inx).PV, AktEingWert, 0)
                        End If
                    End If
                End If
            Next Inx
            ' After all slots, output 1 gets a bit write with value 1 when its Anzahl is 1.
            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
            '********Ende***************
        Catch ex As Exception
            ' Any exception, including a null VDF or a bad mode constant, ends the loop early;
            ' slots already written stay written.
            p_ErrorString = ex.ToString
        End Try
Ende:
    End Function

    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Runs its body only once per instance, even across many GetNow calls, because of the static
    ''' flag.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static m_InitMilliSecondsDone As Boolean

        If (m_InitMilliSecondsDone) Then Exit Sub
        m_InitMilliSecondsDone = True

        ' Off Windows CE the offset stays 0 and is not used by GetNow.
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Dim s As Integer = 0
            Dim s2 As Integer = 0

            s = Now.Second
            s2 = s
            ' Busy-waits for up to one second until the clock's second value changes, so the
            ' offset is captured just after a second boundary.
            While (s2 = s)
                s2 = Now.Second
            End While

            ' The tick remainder at that boundary becomes the reference for the millisecond part.
            ' 1000 is added when TickCount has wrapped negative.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If

    End Sub

    ''' <summary>
    ''' gives msPart of time, does NOT give right seconds!
    ''' Fixes Windows Ce bug!!!!
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim tickMs As Integer = 0

        ' TickCount can be negative after it wraps, and Mod keeps the sign, so 1000 is added to
        ' the remainder.
        tickMs = System.Environment.TickCount Mod 1000
        If tickMs < 0 Then tickMs = tickMs + 1000

        ' Example: an offset of 300 and a remainder of 150 give 1000 + 150 - 300 = 850. An equal
        ' remainder gives 0.
        If (tickMs >= MilliSeconds_offset) Then
            Milliseconds = tickMs - MilliSeconds_offset
        Else
            Milliseconds = 1000 + tickMs - MilliSeconds_offset
        End If

        ' Clamping keeps the result within 0 to 999, so adding it to a time never carries into the
        ' next second.
        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999
    End Function

    ''' <summary>
    ''' replaces "now" to fix Windows Ce bug!!!!
    ''' </summary>
    Public Function GetNow() As DateTime
        'Fixes Windows Ce bug!!!!
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            ' Calibration happens on the first call, so the first GetNow on Windows CE can block
            ' for up to a second.
            InitMilliSeconds()
            Dim tmp As DateTime
            tmp = DateTime.Now
            ' The millisecond estimate is added to DateTime.Now; the result is not checked against
            ' the clock's own seconds.
            tmp = tmp.AddMilliseconds(Milliseconds)
            GetNow = tmp
        Else
            GetNow = DateTime.Now
        End If

    End Function
    ''' <summary>
    ''' Swaps the decimal separator of a number string: with DezTrenZ equal to 1 commas become dots,
    ''' otherwise dots become commas; strings without either character come back unchanged. DezTrenZ
    ''' starts at 0, so "3.5" gives "3,5".
    ''' </summary>
    Function DezFormat(ByVal strEingang As String) As String
        ' InStr is 1-based and returns 0 when the character is absent.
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
    ''' <summary>
    ''' Execute synchron
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute


    End Function
#End Region

#Region "FB spezifische Getter's"

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            FB_Vendor = "M.Muster"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2018 LANNETEC GmbH, www.vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            FB_Version = "1.0.0.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2018.03.06"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the Asc codes of all characters and returns the rounded square root as text; an empty
    ''' string gives "". Example: "AB" sums 65 + 66 = 131, and Sqrt gives about 11.45, so the result
    ''' is "11".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim lLen As Integer
        Dim X As Integer
        Dim lCRC As Integer
        lLen = t.Length()
        If (lLen = 0) Then Return ""
        For X = 0 To lLen - 1
            lCRC = lCRC + Asc(t.Substring(X, 1))
        Next
        ' CInt rounds to the nearest integer, so a sum of 132 (root 11.49) still gives 11, and 133
        ' (root 11.53) gives 12.
        lCRC = CInt(Sqrt(lCRC))
        Return lCRC.ToString()
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the byte-wide mode, 1 to 15 are REAL lengths, and any other index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "BYTE"
                Case 1 To 15
                    Return "REAL"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 15 report 1, and all others report 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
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
            Select Case Index
                ' -1 is answered with the category word, not a parameter label; the other indices
                ' give "mode" or "L " with the index.
                Case -1
                    ' reserved parameter for get the function block inputs name
                    Return Categories(4)
                Case 0
                    Return "mode"
                Case 1 To 15
                    Return "L " & Index.ToString
                Case Else
                    Return ""

            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            ' Fixed at 16 by the field initializer; nothing in the class changes it.
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Index 0 is a bit, 1 to 15 are REAL lengths, and any other index also reports BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1 To 15
                    Return "REAL"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Labels pair with the inputs by index: "mm 3" is the output counterpart of "L 3".
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "done neg."
                Case 1 To 15
                    Return "mm " & Index.ToString
                Case Else
                    Return ""

            End Select
        End Get
    End Property


    ''' <summary>
    ''' Same ranges as IN_Parameter_Optional: 0 to 15 give 1, others give 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' FB - Condition
    ''' </summary>
    ''' <value>Zu setzende Condition</value>
    ''' <remarks>Zur Zeit als Integer ausgeführt</remarks>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            ' Stored as given; the class does not check it against the Conditions enum.
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' Welche Conditions dürfen gesetzt werden, welche müssen den FB ausführen
    ''' </summary>
    ''' <value>reserviert, da -1</value>
    ''' <remarks>Property immer zurück -1</remarks>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' Fixed at -1 whatever FB_Condition holds.
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Genutzte Sprache des Fb
    ''' </summary>
    ''' <value>Sprache 0=dt. 1 = engl.</value>
    ''' <remarks>Wird bei 1 in englischer Sprache angemeldet</remarks>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Beschreibung der Funktion der Funktionsbausteines
    ''' </summary>
    ''' <value>Beschreibung in ausgewählter Sprache</value>
    ''' <remarks>wird von V-BASE ausgelesen und für die Anzeige benutzt; </remarks>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Only 0 gives the German text; 1 and any other value give the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Länge mm REAL"
                Case 1
                    Return "Length_mm REAL"
                Case Else
                    Return "Length_mm REAL"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Name des Fbs
    ''' </summary>
    ''' <value>Kann beim Init gesetzt sein</value>
    ''' <remarks>Dieser Name steht im V-BASE im Feld FB</remarks>
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Eigene Nummer des Fbs
    ''' </summary>
    ''' <value>Kann beim Init gesetzt sein</value>
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Nr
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
#Region "Supported Platform checks"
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
#End Region

    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored: every index reads and writes the same stored object.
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
    ''' Globales VDF Objekt
    ''' </summary>
    ''' <value>Objekt vom Typ des VDF-Interfaces</value>
    ''' <remarks>Beim Init auf das VDF Objekt von LANNETEC zu setzen</remarks>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            ' Holds the host's object; nothing in the class sets it.
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    ''' <summary>
    ''' Globales CALROZO Objekt
    ''' </summary>
    ''' <value>Objekt vom Typ des Lannetec.CALROZO-Interfaces</value>
    ''' <remarks>Beim Init auf das CALROZO Objekt von LANNETEC zu setzen</remarks>
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            ' Stored only for the host; the execution path does not use it, and the same holds for
            ' DEBUG and VISAMVB.
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Globales DEBUG Objekt
    ''' </summary>
    ''' <value>Objekt vom Typ des DEBUG-Interfaces</value>
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    ''' <summary>
    ''' Globales VISAMVB Objekt
    ''' </summary>
    ''' <value>Objekt vom Typ des IVISAMVB-Interfaces</value>
    ''' <remarks>Objekt aus Lannetec-Klassen</remarks>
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
