''' <summary>
''' Watches a block of message bits and sends a text message or e-mail through the CALROZO host for
''' each newly raised bit, with an optional on-screen table for choosing which messages are sent.
''' FB_Init copies the parameter slots, sizes the per-message arrays from the range that
''' CALROZO.GetPVAdr(21, ...) reports, and loads saved per-message choices from output slot 1. Each
''' FB_Execute call reads the configuration inputs, builds or edits the table through
''' Meldeliste_init and Meldeliste_editieren while the configured picture is shown, scans the bits
''' into iMsgStatus and hands pending messages to Meldung_versenden, paced by PauseTime. The fields
''' carry the shared state: iMsgConfig holds each message's send choice, iMsgStatus its send state,
''' and the field Modus decides whether those choices apply. The remaining properties describe the
''' block's inputs, outputs and metadata to the host.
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
    ''' Upper bound 255 gives 256 slots (0 to 255), so FB_Init can copy at most 256 input and 256
    ''' output parameters.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private EingangNr As Integer
    Private AusgangNr As Integer

    Private VOKVERS_OK As Boolean
    Private CALROZOHochlaufFertig As Boolean

    Private m_Name As String = "CALLARO FB SendOut_Notific"
    Private m_IN_Parameter_Length As Integer = 15
    Private m_Out_Parameter_Length As Integer = 5

    ''' <summary>
    ''' Set in FB_Init to 1 when the current culture reads "3.14" as 3.14 (period as decimal
    ''' separator), else 0; DezFormat converts separators to match.
    ''' </summary>
    Private DezTrenZ As Short = 0
    Private Seku_Speicher As Integer
    Private Ueberlauf As Boolean = False
    Private Neustart As Boolean = False
    Private AnsFlanke As Boolean

    ''' <summary>
    ''' MeGr and MePV are where the bit scan in FB_Execute starts, MeAnzahl is the number of message
    ''' bits and MeAnzWorte the number of 16-bit words holding them; all come from the GetPVAdr call
    ''' in FB_Init.
    ''' </summary>
    Private MeGr As Integer
    Private MePV As Integer
    Private MeOffset As Integer
    Private MeAnzahl As Integer
    Private MeAnzWorte As Integer

    ''' <summary>
    ''' -1 means not configured. The selection table is only handled when both ConfigBild and
    ''' ConfigFeld are 0 or more.
    ''' </summary>
    Private ConfigBild As Integer = -1
    Private ConfigFeld As Integer = -1
    Private ConfigTextNo As Integer = -1
    Private ConfigMode As Integer = 0
    ''' <summary>
    ''' -1 makes Meldung_versenden send every pending message regardless of iMsgConfig; any other
    ''' value applies the per-message choices. FB_Init sets it to 0 when saved choices load, and
    ''' FB_Execute sets it again while the configuration picture is shown.
    ''' </summary>
    Private Modus As Integer = -1
    ''' <summary>
    ''' Cell texts for the send column: off, on and remember. Meldeliste_init may replace them with
    ''' configured texts, and Meldeliste_editieren compares cells against them after trimming, since
    ''' the defaults carry padding spaces.
    ''' </summary>
    Private NeinText As String = "    "
    Private JaText As String = " +O  "
    Private RmText As String = " +FB "

    Private ModemQuality As Single
    Private NachrVersendet As Boolean = False
    ''' <summary>
    ''' Earliest time the next message may go out. Each send moves it 1000 ms ahead, and the first
    ''' FB_Execute call sets it one second ahead of start.
    ''' </summary>
    Private PauseTime As DateTime
    Private MsgTimeOut As DateTime

    ''' <summary>
    ''' Send choice per message number, indexed 1 to MeAnzahl: 0 off, 1 on, 2 remember, matching
    ''' what is written to output slot 1.
    ''' </summary>
    Private iMsgConfig() As Short
    ''' <summary>
    ''' Send state per message number: 0 idle, 1 bit raised and waiting to send, 2 handled. It only
    ''' returns to 0 once the bit drops or input 13 bit 7 resets all states.
    ''' </summary>
    Private iMsgStatus() As Byte
    ''' <summary>
    ''' Message IDs returned by CALROZO.MSGSend in Versenden, read back by MSend_Response_Read to
    ''' query the send state.
    ''' </summary>
    Private iMsgID() As Integer

    ''' <summary>
    ''' Becomes True once any SMS recipient has been used; from then on FB_Execute polls
    ''' CALROZO.MSG_GetQuality.
    ''' </summary>
    Private boGSMNutzung As Boolean = False
    Private strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    Dim StartTime As DateTime
    Dim AktSeku As Short
    Dim DifSek As Short
    Dim MSG_ID As Integer
    Dim AktuellBildnummer As Integer
    ''' <summary>
    ''' 1 once the table has been built for the currently shown configuration picture, -1 otherwise,
    ''' so the table is rebuilt only when the picture is opened again.
    ''' </summary>
    Dim ConfBildStatus As Integer = -1
    ''' <summary>
    ''' TickCount modulo 1000 at the moment a second boundary was seen, so Milliseconds() returns 0
    ''' at each second change.
    ''' </summary>
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' Positions match CategorieType, so Categories(CategorieType.data_management) is index 2,
    ''' "data_management".
    ''' </summary>
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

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

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Values 0 to 14 run in sequence; the explicit values restart numbering at 30, so FB_LAST
    ''' follows as 36.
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
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35

        FB_LAST
    End Enum

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        Dim i, j, VersH1, VersH2, VersH3, VersH4, VersH5, VersH6 As Integer

        ' IN_P and Out_P must not have more than 256 elements, or the copy runs past the bounds of
        ' m_IN and m_Out.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' The String-to-Double comparison converts "3.14" with the current culture, so it equals t
        ' only when the period is the decimal separator.
        Dim t As Double = 3.14
        If "3.14" = t Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If
        Seku_Speicher = Second(Now)

        ' Cleared so the first FB_Execute call runs its one-time start step.
        Neustart = False

        VersH1 = VDF.ReadInt(999, 991)
        VersH2 = VDF.ReadInt(999, 992)
        VersH3 = VDF.ReadInt(999, 993)
        VersH4 = VDF.ReadInt(999, 994)
        VersH5 = VDF.ReadInt(999, 995)
        VersH6 = VDF.ReadInt(999, 996)

        ' VOKVERS_OK turns on the startup wait in FB_Execute; it becomes True when VersH1 is above
        ' 11, or is at least 11 together with the VersH2 or VersH3 test.
        If VersH1 > 11 Then VOKVERS_OK = True
        If VersH1 >= 11 And VersH2 >= 0 Then VOKVERS_OK = True
        If VersH1 >= 11 And VersH3 >= 4 Then VOKVERS_OK = True

        CALROZO.GetPVAdr(21, MeGr, MePV, MeOffset, MeAnzahl, "", "")
        If MeAnzahl > 0 Then
            ' A partly used last 16-bit word is scanned as well. For example, 40 alarms give 3
            ' words, and the scan stops after bit 40.
            MeAnzWorte = Fix((MeAnzahl + 15) / 16)
        End If

        ' Upper bound MeAnzahl + 1 lets index j run from 1 to MeAnzahl; index 0 is not used by the
        ' scan or the send loop.
        ReDim iMsgStatus(0 To MeAnzahl + 1)
        ReDim iMsgConfig(0 To MeAnzahl + 1)
        ReDim iMsgID(0 To MeAnzahl + 1)

        ' Saved choices are loaded only if output slot 1 has Anzahl and an array length of at
        ' least MeAnzahl; only then is Modus set to 0 so the choices apply, otherwise it stays -1
        ' and every message is sent.
        For j = 1 To MeAnzahl
            If m_Out(1).Anzahl >= MeAnzahl Then
                If VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) >= MeAnzahl Then
                    Modus = 0
                    iMsgConfig(j) = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, j)
                End If
            End If
        Next j

    End Sub
    Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub
    Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
    Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        'This function will be called every time one in the inputs changes or if the FB belongs to the selected condition. Use Fb_condition to do so!!!!
        Dim iFl As Integer
        Dim k, zae, GrNr, Pvn, BitNr, MeldStatus, j As Integer
        Dim Fehler As Integer

        ' Reset on every call so the check at the end can tell whether this call sent anything.
        NachrVersendet = False

        Try

            If FB_Paused = -1 Then Exit Function

            ' While VOKVERS_OK is set, every call returns here until VDF 999/988 reads nonzero;
            ' "And True" masks with all bits set, so any nonzero value counts. The call that sees
            ' it also returns, so work starts on the next call.
            If VOKVERS_OK = True Then
                If CALROZOHochlaufFertig = False Then
                    iFl = VDF.ReadInt(999, 988)
                    If iFl And True Then
                        CALROZOHochlaufFertig = True
                    End If
                    Exit Function
                End If
            End If

            ' One-time start step: no message is sent during the first second after the first run.
            If Neustart = False Then
                If boGSMNutzung = True Then
                    ModemQuality = CALROZO.MSG_GetQuality()
                End If
                Neustart = True
                PauseTime = GetNow()
                PauseTime = PauseTime.AddMilliseconds(1000)
            End If

            ' With no message bits there is nothing to scan, and the status arrays have only slots
            ' 0 and 1.
            If MeAnzahl < 1 Then
                Exit Function
            End If

            ' Bit 7 of input 13 resets every message to idle, so raised bits are sent again; the
            ' bit is cleared so this happens once per request.
            EingangNr = 13
            If m_IN(EingangNr).Anzahl > 7 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 7, 1) = 1 Then
                    For k = 1 To MeAnzahl
                        iMsgStatus(k) = 0
                    Next k
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 7, 1, 0, 0)
                End If
            End If

            ' For inputs 14, 10, 11 and 12 a constant takes precedence over the linked variable;
            ' without either the value stays at its default, 0 for ConfigMode and -1 for the
            ' others.
            EingangNr = 14
            ConfigMode = 0
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
                ConfigMode = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 7 Then
                ConfigMode = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If

            EingangNr = 10
            ConfigBild = -1
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
                ConfigBild = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                ConfigBild = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If

            EingangNr = 11
            ConfigFeld = -1
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
                ConfigFeld = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                ConfigFeld = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If

            EingangNr = 12
            ConfigTextNo = -1
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
                ConfigTextNo = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                ConfigTextNo = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If

            ' The table is built once each time the configured picture becomes current.
            ' Meldeliste_init returns 1 or -1, so a failed build is retried on the next call.
            If ConfigBild >= 0 And ConfigFeld >= 0 Then
                AktuellBildnummer = CALROZO.GetPictureNumber()
                If ConfigBild = AktuellBildnummer Then
                    If ConfBildStatus < 1 Then
                        If Meldeliste_init() > 0 Then ConfBildStatus = 1
                    End If
                Else
                    ConfBildStatus = -1
                End If
            End If

            ' While the table is active, Modus comes from input 13: a constant sets it directly; a
            ' linked variable sets it to 0 and its bits act as commands; otherwise it stays -1.
            If ConfBildStatus = 1 Then
                Modus = -1
                Dim EigenSpeichern As Boolean = False
                Dim EigenNummer As Integer = 0
                Dim EigenText As String = NeinText

                EingangNr = 13
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
                    Modus = CInt(m_IN(EingangNr).Konstante)
                ElseIf m_IN(EingangNr).Anzahl >= 7 Then
                    Modus = 0

                    ' Bit 0 is not cleared, so while it is set every call toggles the selected
                    ' row; Meldeliste_editieren deselects the row afterwards, so each new
                    ' selection toggles once. With bit 0 clear, any selection is removed.
                    If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 0, 1) = 1 Then 'Messagelist has to be prepare for edit
                        iFl = Meldeliste_editieren()
                        EigenSpeichern = False
                    Else
                        CALROZO.TabSetRowSelected(ConfigFeld, -1)
                    End If

                    ' Bits 1 to 3 are one-shot commands cleared after reading: all on, all
                    ' remember (only when ConfigMode is 1), all off. Checked in that order, a
                    ' later set bit wins, so bit 3 overrides 1 and 2 in the same call.
                    If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 1, 1) = 1 Then
                        EigenSpeichern = True
                        EigenNummer = 1
                        EigenText = JaText
                        VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 1, 1, 0, 0)
                    End If

                    If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 2, 1) = 1 Then
                        If ConfigMode = 1 Then
                            EigenSpeichern = True
                            EigenNummer = 2
                            EigenText = RmText
                        End If
                        VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 2, 1, 0, 0)
                    End If

                    If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 3, 1) = 1 Then
                        EigenSpeichern = True
                        EigenNummer = 0
                        EigenText = NeinText
                        VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 3, 1, 0, 0)
                    End If

                    ' Applies the chosen value to every message: table column 3 rows 1 to
                    ' MeAnzahl, output slot 1 where its Anzahl covers index k, and iMsgConfig.
                    If EigenSpeichern = True Then
                        For k = 1 To MeAnzahl
                            CALROZO.TabWriteCel(ConfigFeld, 3, k, EigenText, 0, 0, 0)
                            If m_Out(1).Anzahl >= k Then
                                Call VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, k, EigenNummer)
                            End If
                            iMsgConfig(k) = EigenNummer
                        Next k
                        EigenSpeichern = False
                    End If
                End If
            End If

            ' Walks MeAnzWorte words of 16 bits from MeGr/MePV, counting messages in zae from 1.
            ' For example, with MeAnzahl 20 the first word gives messages 1 to 16 and bits 0 to 3
            ' of the second give 17 to 20.
            GrNr = MeGr
            Pvn = MePV
            zae = 0
            For k = 0 To MeAnzWorte - 1
                For BitNr = 0 To 15
                    zae += 1
                    If zae > MeAnzahl Then Exit For
                    MeldStatus = VDF.ReadBitB(GrNr, Pvn, BitNr, 1)
                    ' A raised bit marks an idle message as pending; a message already at 2 stays
                    ' there while its bit remains set, so one raised bit sends once.
                    If MeldStatus > 0 And iMsgStatus(zae) = 0 Then
                        iMsgStatus(zae) = 1
                    End If
                    ' Dropping the bit re-arms a handled message. A pending message (1) stays
                    ' pending even if its bit drops before it is sent.
                    If MeldStatus < 1 And iMsgStatus(zae) > 1 Then
                        iMsgStatus(zae) = 0
                    End If
                Next BitNr
                ' PV numbers run 0 to 255 within a group; past 255 the scan moves on to PV 0 of
                ' the next group and stops after group 255.
                Pvn += 1
                If Pvn > 255 Then
                    GrNr += 1
                    Pvn = 0
                End If
                If GrNr > 255 Then
                    Exit For
                End If
                If zae > MeAnzahl Then
                    Exit For
                End If
            Next k

            ' Each send moves PauseTime 1000 ms ahead, so later pending messages in this pass
            ' wait, and at most about one message per second is sent; while waiting, the modem
            ' quality is polled if SMS is in use.
            For j = 1 To MeAnzahl
                If iMsgStatus(j) = 1 Then
                    If GetNow() < PauseTime Then
                        If boGSMNutzung = True Then
                            ModemQuality = CALROZO.MSG_GetQuality()
                        End If
                    Else
                        ' Every path of Meldung_versenden that returns normally returns 2, so the
                        ' message moves to handled even when nothing was sent.
                        Fehler = Meldung_versenden(j, MSG_ID)
                        If Fehler = 2 Then
                            iMsgStatus(j) = 2
                        End If
                    End If
                End If
            Next j

            ' Keeps the modem quality current on calls that sent nothing.
            If NachrVersendet = False Then
                If boGSMNutzung = True Then
                    ModemQuality = CALROZO.MSG_GetQuality()
                End If
            End If

        Catch ex As Exception
            ' Any exception ends this call; the text is exposed through FB_ErrorText.
            p_ErrorString = ex.ToString()
        End Try
    End Function
    ''' <summary>
    ''' Runs once, guarded by the Static flag, and only on Windows CE. It busy-waits until
    ''' Now.Second changes, then records where TickCount stands within its 1000 ms cycle at that
    ''' boundary.
    ''' </summary>
    Private Sub InitMilliSeconds()
        'This function is necessary to generate exact miliseconds on Windows CE, where the System.DateTime.Now.Miliseconds property returns always cero,,,
        Static initialized As Boolean
        If initialized Then Exit Sub
        initialized = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim secNow As Integer = 0
            Dim compare As Integer = 0
            secNow = Now.Second
            compare = secNow
            While compare = secNow
                compare = Now.Second
            End While
            ' Mod keeps the sign of a negative TickCount, so the offset is brought back into 0 to
            ' 999.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub
    Private Function Milliseconds() As Integer
        'This function is necessary to generate exact miliseconds on Windows CE, where the System.DateTime.Now.Miliseconds property returns always cero,,,
        Dim tick As Integer = Environment.TickCount Mod 1000
        Dim ret As Integer
        ' TickCount turns negative after about 24.9 days of uptime, so 1000 is added.
        If tick < 0 Then tick = tick + 1000
        ' Milliseconds since the last full second, wrapping at 1000. For example, with an offset
        ' of 300, a tick of 450 gives 150 and a tick of 100 gives 800. A tick equal to the offset
        ' gives 0.
        If tick >= MilliSeconds_offset Then
            ret = tick - MilliSeconds_offset
        Else
            ret = 1000 + tick - MilliSeconds_offset
        End If
        If ret < 0 Then ret = 0
        If ret > 999 Then ret = 999
        Return ret
    End Function
    ''' <summary>
    ''' On Windows CE the sub-second part is rebuilt from TickCount so the PauseTime comparisons in
    ''' FB_Execute get millisecond resolution; elsewhere it returns DateTime.Now.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim d As DateTime = System.DateTime.Now
            d = d.AddMilliseconds(Milliseconds())
            Return d
        Else
            Return System.DateTime.Now
        End If
    End Function
    ''' <summary>
    ''' Changes the decimal separator only when the string contains a period or comma. For example,
    ''' with DezTrenZ 1 "1,5" becomes "1.5", with 0 "1.5" becomes "1,5".
    ''' </summary>
    Function DezFormat(ByVal strEingang As String) As String

        If InStr(1, strEingang, ".", vbBinaryCompare) > 0 Or InStr(1, strEingang, ",", vbBinaryCompare) > 0 Then
            If DezTrenZ = 1 Then 'Dezimaltrennzeichen war Punkt
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If

    End Function
    ''' <summary>
    ''' Builds the selection table in field ConfigFeld from the message list CALROZO.ReadMsg(-1),
    ''' one row per message with number, text and send state taken from iMsgConfig. Returns 1 after
    ''' building, otherwise -1.
    ''' </summary>
    Function Meldeliste_init() As Integer
        Dim r, CL, EmpfNr As Integer

        Dim SendBank As String = ""
        Dim MelText As String = ""
        Dim ZeiSpli() As String
        Dim isVorhanden As String = ""
        Dim Zeichen As Integer
        Meldeliste_init = -1

        Dim JaSpeichern As Object
        Dim SpeicherSpalte As Object

        Dim txtMessage As String = ""
        Dim txtDevice As String = ""
        Dim txtAction As String = ""

        ' The list is split into lines; each line is expected as number, tab, text.
        MelText = CALROZO.ReadMsg(-1)
        ZeiSpli = Split(MelText, vbCrLf)
        CL = 0
        CL = ZeiSpli.Length - 1

        If CL > -1 Then

            txtDevice = "No. "
            txtMessage = "Message "
            txtAction = "Send "

            ' Six consecutive texts from ConfigTextNo replace the three column headings and the
            ' off, on and remember cell texts; empty results keep the current value. The cell
            ' texts change the fields, so later comparisons use them too.
            If ConfigTextNo >= 0 Then
                Dim result As Object
                result = CALROZO.ReadFText(ConfigTextNo)
                If result <> "" Then txtDevice = result 'New Spaltenname No.
                result = CALROZO.ReadFText(ConfigTextNo + 1)
                If result <> "" Then txtMessage = result 'New Spaltenname Meldung
                result = CALROZO.ReadFText(ConfigTextNo + 2)
                If result <> "" Then txtAction = result 'New Spaltenname senden
                result = CALROZO.ReadFText(ConfigTextNo + 3)
                If result <> "" Then NeinText = result 'Inhalt Aus
                result = CALROZO.ReadFText(ConfigTextNo + 4)
                If result <> "" Then JaText = result 'Inhalt An
                result = CALROZO.ReadFText(ConfigTextNo + 5)
                If result <> "" Then RmText = result 'Inhalt Remember
            End If

            Dim Test(CL, 2) As String
            EmpfNr = 0
            For r = 0 To CL 'Anzahl Zeilen in einer Tabelle bestimmen
                Zeichen = 0
                Zeichen = InStr(1, ZeiSpli(r), vbTab)
                ' Math.Max keeps the Left length at 0 or more when the line has no tab. For
                ' example, "12" & vbTab & "Pump fault" gives tab position 3, number "12" and text
                ' "Pump fault".
                SendBank = Left(ZeiSpli(r), Math.Max(Zeichen - 1, 0))
                isVorhanden = Right(ZeiSpli(r), ZeiSpli(r).Length - Zeichen)
                ' Lines with empty text, text equal to the number followed by " ?", or no tab are
                ' skipped.
                If isVorhanden <> (SendBank & " ?") And isVorhanden.Length > 0 Then
                    If Zeichen > 0 Then
                        Test(EmpfNr, 0) = SendBank
                        Test(EmpfNr, 1) = isVorhanden
                        ' iMsgConfig is indexed by line position plus 1, not by the row counter
                        ' EmpfNr, so a skipped line does not shift later choices.
                        SpeicherSpalte = iMsgConfig(r + 1)
                        ' In ConfigMode 0 a stored remember (2) is shown as on.
                        If ConfigMode = 0 Then
                            If SpeicherSpalte > 1 Then SpeicherSpalte = 1
                        End If
                        If SpeicherSpalte = 1 Then
                            Test(EmpfNr, 2) = JaText 'Speicherspalte associate itens
                        ElseIf SpeicherSpalte = 2 Then
                            Test(EmpfNr, 2) = RmText
                        Else
                            Test(EmpfNr, 2) = NeinText
                        End If
                        EmpfNr += 1
                    End If
                End If
            Next

            ' Copies only the EmpfNr filled rows, so the table has no empty rows from skipped
            ' lines.
            Dim Anzeige(EmpfNr - 1, 2) As String

            For r = 0 To EmpfNr - 1
                Anzeige(r, 0) = Test(r, 0)
                Anzeige(r, 1) = Test(r, 1)
                Anzeige(r, 2) = Test(r, 2)
            Next

            JaSpeichern = 0
            ' Row 0 of the table holds the headings written next; columns 1, 2 and 3 are number,
            ' text and send state, matching what Meldeliste_editieren reads.
            CALROZO.TABImport_StringArray(ConfigFeld, Anzeige, 25, 30, 50, "Tahoma", 10, 0, 0, JaSpeichern)
            CALROZO.TabWriteCel(ConfigFeld, 1, 0, txtDevice, 0, 10, 0)
            CALROZO.TabWriteCel(ConfigFeld, 2, 0, txtMessage, 0, 10, 0)
            CALROZO.TabWriteCel(ConfigFeld, 3, 0, txtAction, 0, 10, 0)
            Dim BackColor, TextColor, LineColor, BackColor2, MarkColor, MarkStyle As Object
            BackColor = 15790320L
            BackColor2 = 0L
            TextColor = 16777215L
            MarkColor = 0L
            LineColor = 13421772
            MarkStyle = 0

            SpeicherSpalte = 0
            CALROZO.TabAutoFormat(ConfigFeld, -1)
            CALROZO.TabSetStyle(ConfigFeld, 0, BackColor, BackColor2, TextColor, MarkColor, LineColor, MarkStyle, SpeicherSpalte)
            CALROZO.TabAlign(ConfigFeld, 1, -1, 1)
            CALROZO.TabAlign(ConfigFeld, 3, -1, 1)
            Meldeliste_init = 1
        End If
    End Function
    ''' <summary>
    ''' Cycles the send state of the selected row and stores it in the table, in output slot 1
    ''' (where its Anzahl covers the number) and in iMsgConfig. In ConfigMode 1 the cycle is off,
    ''' on, remember, off; in mode 0 it is off, on, off. Always returns 0.
    ''' </summary>
    Function Meldeliste_editieren() As Integer
        Dim Akt, MeldeNr As Integer
        Meldeliste_editieren = 0

        Akt = CALROZO.TabGetRowSelected(ConfigFeld)

        ' Row 0 holds the headings, so only rows above 0 are edited; with no row selected nothing
        ' changes.
        If Akt > 0 Then
            ' The message number comes from column 1 of the row, not from the row position, so it
            ' indexes iMsgConfig correctly even when lines were skipped.
            MeldeNr = CALROZO.TabReadCel(ConfigFeld, 1, Akt)
            Dim ZellenWert As Object
            ZellenWert = CALROZO.TabReadCel(ConfigFeld, 3, Akt)
            If Trim(ZellenWert) = Trim(JaText) Then
                If ConfigMode = 0 Then
                    CALROZO.TabWriteCel(ConfigFeld, 3, Akt, NeinText, 0, 0, 0)
                    If m_Out(1).Anzahl >= MeldeNr Then
                        Call VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, MeldeNr, 0) '0=aus
                    End If
                    iMsgConfig(MeldeNr) = 0
                Else
                    CALROZO.TabWriteCel(ConfigFeld, 3, Akt, RmText, 0, 0, 0)
                    If m_Out(1).Anzahl >= MeldeNr Then
                        Call VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, MeldeNr, 2) '2=Remember
                    End If
                    iMsgConfig(MeldeNr) = 2
                End If
            ElseIf Trim(ZellenWert) = Trim(RmText) Then
                CALROZO.TabWriteCel(ConfigFeld, 3, Akt, NeinText, 0, 0, 0)
                If m_Out(1).Anzahl >= MeldeNr Then
                    Call VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, MeldeNr, 0) '0=aus
                End If
                iMsgConfig(MeldeNr) = 0
            Else
                CALROZO.TabWriteCel(ConfigFeld, 3, Akt, JaText, 0, 0, 0)
                If m_Out(1).Anzahl >= MeldeNr Then
                    Call VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, MeldeNr, 1) '1=an
                End If
                iMsgConfig(MeldeNr) = 1
            End If
            ' Deselecting stops FB_Execute from toggling the same row again on the next call while
            ' input 13 bit 0 stays set.
            CALROZO.TabSetRowSelected(ConfigFeld, -1)
        End If
    End Function

    ''' <summary>
    ''' Sends message MeldeNr to the recipient chosen by input 1, with input 2 as the first line,
    ''' and copies it to the CC recipient from input 8 if the main send happened. Returns 2 on every
    ''' normal exit.
    ''' </summary>
    Function Meldung_versenden(ByVal MeldeNr As Integer, ByVal MSG_ID As Integer) As Integer
        Dim EmpfaengerMobil As String
        Dim EmpfaengerBank As String
        Dim RefBasis As String = ""
        Dim EmpfaengerBankTyp As String = ""
        Dim Modus As Integer = 0
        Dim Name_Bank As String = ""
        Dim Name_Mobil As String = ""
        Dim Text_from_System As String = ""
        Dim Text_from_User As String = ""
        Dim EmpfaengerMobilTyp As String = ""
        Dim SenDadresse As String = ""
        Dim SendVorgabe As String = ""
        Dim EMailText As String = ""
        Dim EMailAdresse As String = "info@vendor.example"
        Dim TelAbsender As String = "CALLARO MSG send_FB"
        Dim TimeOutTime As Integer = 1000

        NachrVersendet = False

        EingangNr = 1
        If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
            Modus = CInt(m_IN(EingangNr).Konstante)
        ElseIf m_IN(EingangNr).Anzahl > 15 Then
            Modus = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
        End If
        ' Me.Modus (the field) and Modus (the local from input 1) are different variables. A
        ' local value below 1 always stops the send. While the field is -1, per-alarm selection
        ' in iMsgConfig is ignored further down.
        If Me.Modus <> -1 Or Modus < 1 Then
            If Modus < 1 Then 'nur bestimmte Meldungen verschicken? wenn nicht: meldetext verschicken
                Meldung_versenden = 2
                Exit Function
            End If
        End If

        ' For these string inputs a constant wins; otherwise text of up to 120 characters is read
        ' from the linked array when its Anzahl is at least 960 and its length at least 60.
        EingangNr = 2
        If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
            Name_Bank = m_IN(EingangNr).Konstante
        ElseIf m_IN(EingangNr).Anzahl >= 960 Then
            If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) >= 60 Then
                Name_Bank = Trim(VDF.ReadArrayItemASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 120))
            End If
        End If

        EingangNr = 8
        If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
            Name_Mobil = m_IN(EingangNr).Konstante
        ElseIf m_IN(EingangNr).Anzahl >= 960 Then
            If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) >= 60 Then
                Name_Mobil = Trim(VDF.ReadArrayItemASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 120))
            End If
        End If

        EingangNr = 15
        If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
            EMailAdresse = Trim(m_IN(EingangNr).Konstante)
        ElseIf m_IN(EingangNr).Anzahl >= 960 Then
            If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) >= 60 Then
                EMailAdresse = Trim(VDF.ReadArrayItemASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 120))
            End If
        End If

        ' The local Modus picks the recipient input. For example, 1 reads m_IN(3) and 2 reads
        ' m_IN(4). Values below 1 have already stopped the send above.
        EingangNr = 2 + Modus
        If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then 'a constant is in use
            SenDadresse = m_IN(EingangNr).Konstante
        ElseIf m_IN(EingangNr).Anzahl >= 960 Then
            If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) >= 60 Then
                SenDadresse = Trim(VDF.ReadArrayItemASCII(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 120))
            End If
        End If

        ' A recipient shorter than 5 characters is replaced by the CC recipient, which is then
        ' cleared so it is not sent twice; with neither usable, nothing is sent.
        If Len(SenDadresse) < 5 Then
            If Len(Name_Mobil) > 4 Then
                SenDadresse = Name_Mobil
                Name_Mobil = ""
            Else
                Meldung_versenden = 2
                Exit Function
            End If
        End If

        Dim ZeiSte As String
        ZeiSte = Now.ToString("yyyy-MM-dd, HH:mm:ss, ")
        ' Body: "# " and the number, a date-time line, then the message text from CALROZO.ReadMsg.
        EMailText = "# " & MeldeNr.ToString & vbCrLf & "DT: " & ZeiSte & " " & vbCrLf & Trim(CALROZO.ReadMsg(MeldeNr))

        If EMailText = "" Then
            EMailText = ZeiSte & " MSG_# " & MeldeNr.ToString
        End If

        SendVorgabe = Trim(Name_Bank) & vbNewLine & Trim(EMailText)
        ' An "@" in the recipient selects e-mail with input 15 as sender address; otherwise SMS
        ' with the fixed sender name, text cut to 140 characters and GSM polling turned on.
        If InStr(SenDadresse, "@") > 0 Then ' Empfaenger enthaelt ein @ Zeichen => Email Nachricht
            EmpfaengerBankTyp = "EMAIL"
            EmpfaengerBank = Trim(EMailAdresse)
        Else 'sonst eine SMS
            EmpfaengerBankTyp = "GSMSMS"
            EmpfaengerBank = Trim(TelAbsender)
            boGSMNutzung = True
            If Len(SendVorgabe) > 140 Then SendVorgabe = Left(SendVorgabe, 140)
        End If

        ' With the field Modus at -1 the message is sent regardless of its choice; otherwise only
        ' when iMsgConfig(MeldeNr) is 1 or 2. Each send pushes PauseTime 1000 ms ahead.
        If Me.Modus = -1 Then
            MSG_ID = CALROZO.MSGSend(EmpfaengerBankTyp, EmpfaengerBank, SenDadresse, SendVorgabe)
            NachrVersendet = True
            PauseTime = GetNow()
            PauseTime = PauseTime.AddMilliseconds(TimeOutTime)
            Meldung_versenden = 2
        Else
            If iMsgConfig(MeldeNr) > 0 Then
                MSG_ID = CALROZO.MSGSend(EmpfaengerBankTyp, EmpfaengerBank, SenDadresse, SendVorgabe)
                NachrVersendet = True
                PauseTime = GetNow()
                PauseTime = PauseTime.AddMilliseconds(TimeOutTime)
            End If

            Meldung_versenden = 2
        End If

        ' The CC copy goes out only if the main message did, and picks e-mail or SMS from its own
        ' address the same way.
        If NachrVersendet = True Then
            If Trim(Name_Mobil) <> "" Then
                If InStr(Name_Mobil, "@") > 0 Then ' Empfaenger enthaelt ein @ Zeichen => Email Nachricht
                    EmpfaengerMobilTyp = "EMAIL"
                    EmpfaengerMobil = Trim(EMailAdresse)
                Else 'sonst eine SMS
                    EmpfaengerMobilTyp = "GSMSMS"
                    EmpfaengerMobil = Trim(TelAbsender)
                    boGSMNutzung = True
                    If Len(SendVorgabe) > 140 Then SendVorgabe = Left(SendVorgabe, 140)
                End If
                ' The CC text is the main text prefixed with "CC >> ".
                RefBasis = CALROZO.MSGSend(EmpfaengerMobilTyp, EmpfaengerMobil, Name_Mobil, "CC >> " & SendVorgabe)
            End If
        End If
    End Function
    ''' <summary>
    ''' Sends a subject and text as e-mail or SMS, stores the returned ID in iMsgID(Melde_ID) for
    ''' MSend_Response_Read and writes it to output slot 3 when that slot's Anzahl is above 15.
    ''' </summary>
    Private Sub Versenden(ByVal Betreff As String, ByVal MsgText As String, ByVal Melde_ID As Integer)
        Dim txt As String = ""
        Dim artType As Integer = 1 'SMS/Email/MMS/...
        Dim MessageEmpfaengerAdresse As String = " "
        Dim bMessageBodySend As Byte
        Dim MessageBodySend As String = " "
        Dim SenDadresse As String
        Dim MessageBody As String
        Dim Rueckgabewert As Object
        Dim Empfaengermedium As String = ""
        Dim EmpfaengerMobil As String
        Dim Sender As String
        Dim I As Integer = 0
        Dim iRetSend As Integer = 0
        Dim AlleTexte As String
        Dim GSMQualitaet As Single
        Dim CreditBank As String
        Dim EMailText As String = ""
        Dim EMailAdresse As String = "info@vendor.example"
        Dim TelAbsender As String = "CALLARO MSG send_FB"
        Dim TimeOutTime As Integer = 1000

        SenDadresse = " "
        CreditBank = ""

        ' Subject and text are joined on two lines; for SMS the result is cut to 140 characters.
        AlleTexte = Trim(Betreff) & vbNewLine & Trim(MsgText)
        EmpfaengerMobil = ""
        EmpfaengerMobil = Trim(SenDadresse)
        Empfaengermedium = ""
        If InStr(EmpfaengerMobil, "@") > 0 Then 'Empfaenger enthaelt ein @ Zeichen => Email Nachricht
            Empfaengermedium = "EMAIL"
            SenDadresse = Trim(EMailAdresse)
        Else 'sonst eine SMS
            Empfaengermedium = "GSMSMS"
            SenDadresse = Trim(TelAbsender)
            If Len(AlleTexte) > 140 Then AlleTexte = Left(AlleTexte, 140)
        End If

        ' artType is fixed at 1, so this block runs, and in the final block only SchreibeTextLog
        ' is called; the DEBUG prints need artType above 1.
        If artType <> 99 Then
            iRetSend = CALROZO.MSGSend(Empfaengermedium, SenDadresse, EmpfaengerMobil, AlleTexte)
            iMsgID(Melde_ID) = iRetSend

            If m_Out(3).Anzahl > 15 Then
                VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, iRetSend, 0)
            End If

            If Empfaengermedium = "GSM" Then
                If m_Out(4).Anzahl > 31 Then
                    GSMQualitaet = CALROZO.MSG_GetQuality()
                    VDF.WriteReal(m_Out(4).GR, m_Out(4).PV, GSMQualitaet, 0)
                End If
                If m_Out(5).Anzahl > 31 Then
                    Rueckgabewert = CALROZO.MSG_GetCredit()
                    VDF.WriteReal(m_Out(5).GR, m_Out(5).PV, Rueckgabewert, 0)
                End If
            End If
        End If

        If artType > 0 Then
            txt = Empfaengermedium & " MSG= " & Melde_ID.ToString & " ID= " & iRetSend.ToString
            Rueckgabewert = txt
            If artType > 1 Then DEBUG.DPrint(Rueckgabewert)
            If artType > 1 Then DEBUG.DPrint("ID=" & iRetSend.ToString & "Sende Ft:" & Empfaengermedium.ToString & " From:" & SenDadresse.ToString & " TO:" & EmpfaengerMobil.ToString & "MSG = " & AlleTexte.ToString & " L:" & Len(AlleTexte).ToString)
            SchreibeTextLog()
        End If
    End Sub
    ''' <summary>
    ''' Reads the state of the message sent for Melde_ID. -1 and 1 give an empty text with RespNr 1;
    ''' 2 gives an OK text. Any other state is written with the stored ID to output slots 6 and 7
    ''' and returned as an error text. Melde_ID of 0 or less changes nothing.
    ''' </summary>
    Private Sub MSend_Response_Read(ByVal Melde_ID As Integer, ByRef RespText As String, ByRef RespNr As Integer)
        Try
            If Melde_ID > 0 Then
                RespNr = CALROZO.MSGState(iMsgID(Melde_ID))
                If RespNr = -1 Then
                    RespText = ""
                    RespNr = 1
                    Exit Sub
                ElseIf RespNr = 1 Then
                    RespText = ""
                    Exit Sub
                ElseIf RespNr = 2 Then
                    RespText = "Msg:" & Melde_ID.ToString & " -OK-"
                    Exit Sub
                ElseIf RespNr <> 1 Then
                    If m_Out(6).Anzahl > 15 Then VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, RespNr, 0)
                    If m_Out(7).Anzahl > 15 Then VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, iMsgID(Melde_ID), 0)
                    If RespNr <> 2 Then RespText = "Msg:" & Melde_ID.ToString & " Error State = " & RespNr
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            p_ErrorString = ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Builds a daily file name in the folder from CALROZO.GetFolder(3), or GetFolder(1) when that
    ''' is empty, then creates the file if missing or opens it for append; both paths flush and
    ''' close the stream before returning.
    ''' </summary>
    Sub SchreibeTextLog()
        Try

            Dim FileName As String = ""
            Dim Ordnerlist As String = ""
            Dim LogPath As String = ""
            Dim DesMonat, leer As String
            Dim DesJahr As String
            Dim DesTag As String
            Dim Heute As String

            Dim akt_stream As System.IO.FileStream = Nothing

            leer = ""
            If leer <> "" Then 'Steht ein Verzeichnis in einem Feld zur Verfügung?
                FileName = leer
                If System.IO.Directory.Exists(FileName) = False Then
                    System.IO.Directory.CreateDirectory(FileName)
                End If
            Else 'wenn nichts in der Liste steht nehmen wir das Ordnerverzeichnis
                If CALROZO.GetFolder(3) <> "" Then
                    FileName = CALROZO.GetFolder(3)
                Else
                    FileName = CALROZO.GetFolder(1)
                End If
            End If

            ' Month and day are padded to two digits, so 3 becomes "03" and the name sorts by date
            ' as year, month, day followed by "_FB_V_Msg_Log.txt".
            DesMonat = Month(Now)
            If Len(DesMonat) = 1 Then DesMonat = "0" & DesMonat
            DesTag = Day(Now)
            If Len(DesTag) = 1 Then DesTag = "0" & DesTag
            DesJahr = Year(Now).ToString
            Ordnerlist = DesJahr & DesMonat & DesTag & "_FB_V_Msg_Log.txt"
            LogPath = IO.Path.Combine(FileName, Ordnerlist)

            akt_stream = Nothing
            Heute = System.DateTime.Now.ToString("dd.MM.yyyy  HH:mm:ss")

            If System.IO.File.Exists(LogPath) = False Then
                akt_stream = New System.IO.FileStream(LogPath, System.IO.FileMode.CreateNew, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite)
                akt_stream.Flush()
                akt_stream.Close()
                Exit Sub
            Else
                akt_stream = System.IO.File.Open(LogPath, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite)
                akt_stream.Flush()
                akt_stream.Close()
                Exit Sub
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString()
        End Try

    End Sub
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
    ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jane Doe"
        End Get
    End Property
    ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2019 Vendor GmbH, www.vendor.example"
        End Get
    End Property
    ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.8"
        End Get
    End Property
    ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.08.22"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            '0=no licencecheck,1=ready to run,-1=not licenced,-2=licence time over
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes of t and returns the square root as an integer string. For example,
    ''' "AB" gives 65 + 66 = 131, whose root 11.45 becomes 11, so "11". Empty input returns "".
    ''' </summary>
    Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim CRC As Integer
        For i As Integer = 0 To t.Length - 1
            CRC += Asc(t.Substring(i, 1))
        Next
        CRC = Math.Sqrt(CRC)
        Return CRC.ToString
    End Function
    ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Index -1 returns the category. The slot FB_Execute reads for each entry is this index plus
    ''' one, for example m_IN(15) for the sender address and m_IN(8) for the CC recipient; input 1
    ''' chooses recipient m_IN(2 + value), so 1 selects P1 in m_IN(3).
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "period/shift "
                Case 1
                    Return "subject txt"
                Case 2
                    Return "recipient P1"
                Case 3
                    Return "recipient P2"
                Case 4
                    Return "recipient P3"
                Case 5
                    Return "recipient P4"
                Case 6
                    Return "escal. recipient"
                Case 7
                    Return "CC recipient"
                Case 8
                    Return "feedb.time out (s)"
                Case 9
                    Return "conf.picture no."
                Case 10
                    Return "conf.field no."
                Case 11
                    Return "conf.text no."
                Case 12
                    Return "conf.flags"
                Case 13
                    Return "conf.mode"
                Case 14
                    Return "sender address" 'callaro sender address
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indexes 0 to 14 match IN_Parameter_Description; any other index reports "BIT".
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT" 'pause shift
                Case 1, 2, 3, 4, 5, 6, 7
                    Return "STRING"

                Case 8
                    Return "INT"
                Case 9, 10, 11
                    Return "INT"
                Case 12
                    Return "BYTE"
                Case 13
                    Return "BYTE"
                Case 14
                    Return "String"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 0 'self sufisant Input optional normal -1
                Case 1
                    Return 0 'self sufisant Input optional normal -1
                Case 2
                    Return 2
                Case 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13
                    Return 0 'self sufisant Input optional normal -1
                Case 14
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' As with the inputs, the m_Out slot used in code is this index plus one: m_Out(1) holds the
    ''' configuration array and m_Out(4) the GSM quality.
    ''' </summary>
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "configuration"
                Case 1
                    Return "actual msg"
                Case 2
                    Return "last error"
                Case 3
                    Return "GSM quality"
                Case 4
                    Return "GSM credit"
                Case 5
                    Return "send error"
                Case 6
                    Return "send error ID"

                Case Else
                    Return " "
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "Array of INT"
                Case 1, 2
                    Return "INT"
                Case 3, 4
                    Return "REAL"

                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length 'v1/s1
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
    ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property
    Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ''' <summary>
    ''' Language 0 returns the German text; 1 and any other value return the English one.
    ''' </summary>
    ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case (m_LanguageID)
                Case 0
                    Return "Versende Meldungen"
                Case 1
                    Return "SendOut notifications"
                Case Else
                    Return "SendOut notifications"
            End Select
        End Get
    End Property
    Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Property FB_NR As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Property FB_Timeout As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False 'kein GUI
        End Get
    End Property
    Dim m_MainForm As Object

    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' VDF and CALROZO must be assigned before FB_Init, which reads from both right away.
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
    Property DEBUG As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Property VISAMVB As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
