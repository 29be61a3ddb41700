Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    ' Verbindungen zum VISAM-Programmkernel
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0 ' 0 unbenutzt, 1..3 loggin in Nacharchiv
    Private m_Error As Integer  ' Fehler des FB, als Schalter für OK-None-OK
    Private m_Fehlerstring As String

    Private m_BinNochDran As Boolean
    Private Helper As Boolean ' Aktuellen Wert zurückschreiben

    Private m_LanguageID As Integer ' Zwischenpuffer für LanguageID
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

    Private Enum Conditions
        FB_No_condition
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich          ' immer wenn neue Sekunde beginnt
        FB_Sekuendlich_10       ' immer wenn neue Sekunde beginnt, aber max. alle 10 Sekunden
        FB_Minütlich            ' immer wenn neue Minute beginnt
        FB_Minütlich_5          ' immer wenn neue Minute beginnt, aber max. alle 5 Minuten
        FB_Minütlich_10         ' immer wenn neue Minute beginnt, aber max. alle 10 Minuten
        FB_Minütlich_15         ' immer wenn neue Minute beginnt, aber max. alle 15 Minuten
        FB_Stündlich            ' immer wenn neue Stunde beginnt
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        ''' <summary>
        ''' Members after this one continue from 30, so FB_Startabgeschlossen is 31 and FB_LAST is
        ''' 36. The members before it run from 0 to 14.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    '-- privater Typ zur Deklaration der Kategorie im EDD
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

#Region "Kernel-Bibliotheken (Dateien)"

    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private m_Name As String = "CALLARO FB Real_S5Time"
    ''' <summary>
    ''' FB_Execute reads indices 1 to 16, one past this length of 16.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16
    Private m_Out_Parameter_Length As Integer = 16


    ''' <summary>
    ''' Holds 17 elements (0 to 16), so the loop's upper index 16 stays in bounds. All start at 0,
    ''' so on the first cycle any output that does not read 0 counts as changed and is copied to the
    ''' input.
    ''' </summary>
    Private OutWertSpeicher(16) As Single
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

#End Region

    Private Inx As Int16
    Private AktEingWert As Single
    Private AktAusgWert As Single
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' The order here must match CategorieType, because an enum value is used directly as the array
    ''' index.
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

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(value As Integer)

        End Set
    End Property


    ''' <summary>
    ''' Mit True erzwingt Visam den synchronen Ablauf von FB_Execute, mit False den asynchronen Ablauf.
    ''' Wird erst beim Laden des Bausteins gelesen, daher ist eine Änderung zur Laufzeit nicht sinnvoll.
    ''' </summary>
    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            ' 0 = CallFB_Execute(aCallPoint Asn Integer, ByVal aThread As Boolean = True)
            ' 1 = Asynchrone Verarbeitung in FB_Execute (EA in der Visu oder unregelmäßig)
            ' 2 = Asynchrone VERARBEITUNG - NUR IN ABSTÄNDEN 
            ' 3 = SMS-Manager und SMS bearbeiten
            ' 4 = MODEM (XYZ)
            Return 0
        End Get
    End Property

#Region "FB_Init"
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        'wird einmalig beim laden aufgerufen
        Dim Zaehler As Integer
        ' Keeps as many entries as the kernel passes. More than 256 entries on either side runs
        ' past m_IN or m_Out and throws.
        For Zaehler = 0 To (IN_P.Length - 1)
            m_IN(Zaehler) = IN_P(Zaehler)
        Next

        ' Output entries are kept in the same way as the input entries and have the same 256-entry
        ' limit.
        For Zaehler = 0 To (Out_P.Length - 1)
            m_Out(Zaehler) = Out_P(Zaehler)
        Next

    End Sub
#End Region

#Region "FB_Close"
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_CLose
        'wird einmalig beim entladen aufgerufen
    End Sub
#End Region

#Region "FB_Reset"
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
#End Region

#Region "FB_Execute"
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try


            If FB_Paused = -1 Then Exit Function


            ' Pairs run from index 1 to 16; index 0 of m_IN, m_Out and OutWertSpeicher is never
            ' used by this loop. A pair whose input and output counts do not both match is skipped
            ' without any message.
            For Inx = 1 To 16


                ' Sind Parameter vorhanden?
                If m_IN(Inx).Anzahl = 32 And m_Out(Inx).Anzahl = 16 Then
                    AktAusgWert = VDF.ReadSiT(m_Out(Inx).GR, m_Out(Inx).PV)
                    ' The output side takes priority. Only when the output still equals the value
                    ' remembered from the last cycle is the input looked at, so if both sides
                    ' change in one cycle the output value wins and the input change is
                    ' overwritten.
                    If AktAusgWert <> OutWertSpeicher(Inx) Then
                        DEBUG.DPrint("Ausg = " & AktAusgWert & "  Speicher = " & OutWertSpeicher(Inx))
                        VDF.WriteReal(m_IN(Inx).GR, m_IN(Inx).PV, AktAusgWert, 0)
                        ' Remembering the value just written to the input keeps the next cycle
                        ' from seeing the same output value as a new change. Example: memory 5,
                        ' output reads 9, so the input gets 9 and memory becomes 9; next cycle the
                        ' output reads 9 again and only the input is compared.
                        OutWertSpeicher(Inx) = AktAusgWert
                    Else
                        AktEingWert = VDF.ReadReal(m_IN(Inx).GR, m_IN(Inx).PV)
                        If AktEingWert <> AktAusgWert Then
                            DEBUG.DPrint("Ausg = " & AktAusgWert & " Eing = " & AktEingWert)
                            VDF.WriteSiT(m_Out(Inx).GR, m_Out(Inx).PV, AktEingWert, 0)
                            ' The memory follows the value written to the output, so on the next
                            ' cycle the output reads as unchanged and the value is not copied back
                            ' to the input. Example: memory 5, output 5, input 7, so the output
                            ' gets 7 and memory becomes 7; next cycle output and input both read 7
                            ' and nothing is written.
                            OutWertSpeicher(Inx) = AktEingWert
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' An exception ends the cycle, and the pairs after the failing one are not processed
            ' until the next call. Its text is kept for FB_ErrorText, and the function returns 0
            ' in every case.
            p_ErrorString = ex.ToString
        End Try
    End Function
#End Region

#Region "InitMilliseconds"
    Private Sub InitMilliSeconds()
        ' A Static local in an instance method keeps one flag per instance, so the calibration
        ' below runs once for each block, not once per call.
        Static m_BInMilliSecondsInit As Boolean
        If m_BInMilliSecondsInit Then Exit Sub
        m_BInMilliSecondsInit = True

        ' The calibration applies only on Windows CE. On other platforms the offset stays 0 and
        ' the flag is still set.
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' Die Sekundenanzahl ist nicht richtig mit den MilliSekunden synchronisiert,
            ' mehr noch schwankt der Wert der MilliSekunden unsystematisch. Nur die Sekunden
            ' sind gültig. Deswegen verwenden wir unseren eigenen Timer als Berechnungsgrundlage.
            ' jeweils einmal um den Wert der Sekunden feststellen und warten, bis die Sekunde
            ' "echt" springt
            Dim Sekunden As Integer = 0
            Dim SekundenNachher As Integer = 0

            Sekunden = Now.Second
            SekundenNachher = Sekunden

            ' Spins without sleeping until the second value changes, which can hold the calling
            ' thread for up to about one second.
            While SekundenNachher = Sekunden
                SekundenNachher = Now.Second
            End While

            ' The tick count at the moment the second changes is taken as the zero point of the
            ' millisecond count. Environment.TickCount turns negative after about 24.9 days of
            ' uptime, and then Mod gives a negative remainder. Adding 1000 keeps the offset
            ' between 0 and 999.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
        End If
    End Sub

    ''' <summary>
    ''' Nur unter Windows CE: Ermittelt die echten Millisekunden (= StoppUhr des CE-Geraets)
    ''' </summary>
    ''' <returns>Millisekunden (0-999)</returns>
    Private Function Milliseconds() As Integer
        Dim count As Integer

        count = Environment.TickCount Mod 1000
        If count < 0 Then count += 1000
        ' The result counts forward from the offset and wraps at 1000. Example: offset 300 and
        ' count 750 give 450; offset 300 and count 200 give 1000 + 200 - 300 = 900.
        If count >= MilliSeconds_offset Then
            Milliseconds = count - MilliSeconds_offset
        Else
            Milliseconds = 1000 + count - MilliSeconds_offset
        End If

        ' The result stays within 0 to 999, so AddMilliseconds in GetNow never adds a full second
        ' or more.
        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999
    End Function

    ''' <summary>
    ''' Ermittelt Datum und Uhrzeit exakt (nur unter Windows CE)
    ''' </summary>
    ''' <returns>aktuelle Zeit inklusive Millisekunden</returns>
    Public Function GetNow() As DateTime
        ' InitMilliSeconds is called on every CE call, but after the first call it returns at
        ' once.
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()

            Dim ret As DateTime = DateTime.Now
            ret = ret.AddTicks(-(ret.Ticks Mod TimeSpan.TicksPerSecond))
            ret = ret.AddMilliseconds(Milliseconds)

            GetNow = ret
        Else
            ' Off Windows CE the offset is never calibrated, and the plain system time is
            ' returned.
            GetNow = DateTime.Now
        End If
    End Function
#End Region

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

#Region "CallaRoEigenschaften"

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Musterfirma GmbH, www.musterfirma.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property

    ''' <summary>
    ''' Gibt die Versions-Information des FBs gegenueber dem VISAM-Kernel anzeigen
    ''' FB_IsLicensed=0: FB wird nicht als gültig, nicht freigegeben oder lizensiert angesehen.
    '''                  Ausgabe einer Standard-Meldung.
    ''' FB_IsLicensed=1: FB wird als gültig und freigegeben angesehen.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Wird aufgerufen um eine CRC ihrer Daten zu bestimmen
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim Zaehler As Integer
        Dim h As Integer
        ' An empty string returns an empty result, not "0". A Nothing argument throws when Length
        ' is read.
        If t.Length = 0 Then Return ""
        ' Eine einfache Summenpruefung
        For Zaehler = 0 To t.Length - 1
            h = h + Asc(t.Substring(Zaehler, 1))
        Next
        ' Converting a Double to Integer in CType rounds to the nearest whole number, with halves
        ' going to the even number. Example: "AB" gives 65 + 66 = 131, the square root is about
        ' 11.45, and the result is "11". Strings that hold the same characters in any order give
        ' the same result.
        h = CType(Math.Sqrt(CType(h, Double)), Integer)
        Return h.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

#Region "Eingangsparameter"
    ''' <summary>
    ''' Der Datentyp des Eingangsparameters. Wenn hier ein Wort verwendet wird, dann müssen Text und Zahl durch einen senkrecheten Strich abgegrenzt sein (also z.B. Bit|1001|#DEF)
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' The ranges 0 to 15 match the parameter length of 16. Any other index reports BIT.
            Select Case Index
                Case 0 To 15
                    Return "REAL"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Mit dieser Eigenschaft liefert der FB die Info ab, ob der Eingangsparameter vorhanden sein MUSS
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns >Es gibt die Optionalen Einstellungen DEF_IN_PARAMETER_MUSS und DEF_IN_PARAMETER_OPTIONAL, oder 0 um den Parameter wegzulassen</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' A parameter with an index of 0 to 15 returns 1, and any other index returns 0, which
            ' drops that parameter.
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Der Beschreibungstext, welcher im Diagramm angezeigt wird
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns>Der Text wird im Diagramm dem Eingangsparameter vorangestellt,und die Kategorie wird im oberen Teil in einer kleinen Box dargestellt</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1 ' Die "Kopfdaten" werden mit dem Index -1 geliefert ...
                    ' Index -1 does not describe a parameter. It returns the category for the
                    ' block's header, which here is "converter".
                    Return Categories(CategorieType.converter) ' Kategorie (Kopfdaten)
                Case 0 To 15
                    Return "I " & Index.ToString
                Case Else
                    Return ""
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Der Eingangsparameter wird als Word-Array übergeben, und es können somit maximal 32000 Eingangsparameter verwendet werden.
    ''' Über diesen Wert kann die Anzahl der Eingangsparameter festgelegt werden, so dass FB_INit anschliessend mit 
    ''' dem konkreten Parameter-Array aufgerufen wird.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Der DatenPointer enthält immer 16 Bit, wodurch auch die Anzahl der Parameter immer ein VielfachesVON 16 sein muss</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
#End Region

#Region "Ausgangsparameter"
    ''' <summary>
    ''' Der Datentyp des Ausgangsparameters. Wenn hier ein Wort verwendet wird, dann müssen Text und Zahl durch einen senkrechten Strich abgegrenzt sein (also z.B. Bit|1001|#DEF)
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Der Beschreibungstext, welcher im Diagramm angezeigt wird
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns>Der Text wird im Diagramm dem Ausgangsparameter vorangestellt, der Übergabetext wird bei Verwendung von Ankerverbindung angezeigt</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 To 15
                    Return "O " & Index.ToString
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Mit dieser Eigenschaft liefert der FB die Info ab, ob der Ausgangsparameter vorhanden sein MUSS
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns >Es gibt die Optionalen Einstellungen DEF_OUT_PARAMETER_MUSS und DEF_OUT_PARAMETER_OPTIONAL, oder 0 um den Parameter wegzulassen</returns>
    ''' <remarks></remarks>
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

    ''' <summary>
    ''' Der Ausgangsparameter wird als Word-Array übergeben, und es können somit maximal 32000 Ausgangsparameter verwendet werden.
    ''' Über diesen Wert kann die Anzahl der Ausgangsparameter festgelegt werden, so dass FB_INit anschliessend mit 
    ''' dem konkreten Parameter-Array aufgerufen wird.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Der DatenPointer enthält immer 16 Bit, wodurch auch die Anzahl der Parameter immer ein VielfachesVON 16 sein muss</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#End Region

#Region "Bedingungen"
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
            ' Reports -1 to the kernel as the condition requirement for this block.
            Return -1
        End Get
    End Property
#End Region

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
            ' Language 0 gets the German text. Every other ID, including unknown ones, falls back
            ' to the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Real nach Simatic S5Time"
                Case 1 ' LAN_ENGLISH
                    Return "Real to Simatic S5Time"
                Case Else
                    Return "Real to Simatic S5Time"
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

    ''' <summary>
    ''' Teilt dem Kernel mit ob der FB auf einem CE-Gerät zu Verwendung steht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            ' Wenn True wird der FB als Lizensiert markiert wenn er auf einem CE-Gerät steht
            Return True
        End Get

    End Property

    ''' <summary>
    ''' Teilt dem Kernel mit ob der FB auf einem PC-Gerät zu Verwendung steht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            ' Teilt dem Kernel mit ob der FB auf einem PC-Gerät zu Verwendung steht
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            ' Der Baustein kann auf einem 64bit-System nur verwendet werden, wenn der gesamte Kernel im 64bit-Kompatibilitätsmodus läuft.
            Return False
        End Get
    End Property

#Region "Variablen und Fenster"
    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            'Gibt an, ob der FB mit einem eigenen Layer-Fenster arbeitet.
            Return False
        End Get
    End Property

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal value As Object)
            m_MainForm = value
        End Set
    End Property

    Private m_MainForm As Object ' Die Main-Form

#End Region

#End Region

#Region "toplevel properties"

    ''' <summary>
    ''' Zugriff auf den VDF-Adapter für Lese und Schreibkommandos
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>VDF Austausch ( Profiler ) 27.8.2014</remarks>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Zugriff auf die CALROZO-Kernel-Funktionen (Kompilieren, SPS-Kommunikation, Netzwerk)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Einbinden des DEBUG-Adapters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    '''<summary>
    ''' Rückgabe der Klasse IVISAMVB, welches Eigenschaften und Methoden des Kernels beinhaltet.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Speziell für Visam dynamisch konfigurierbare Bausteine:
    ''' </remarks>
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
