' Drives a blind's up and down relay bits from two key inputs, a shading level and a target
' position, and tracks the blind's travel and slat tilt purely by elapsed time in milliseconds.
' The host hands in parameter slots through FB_Init, sets the VDF data access through the VDF
' property, then calls FB_Execute cyclically. Every read and write of a process value goes through
' VDF, using the GR, PV and Offset of a slot. All state lives in fields between cycles: latched
' travel flags, held-key flags, target and shading moves, one start time and start position per
' movement, and a 500 ms pause after each stop. Time comes from GetNow, which on Windows CE adds a
' TickCount-based millisecond part.
Imports System.Threading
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
    ''' <summary>
    ''' Fixed 256-slot copies of the host's parameter arrays; FB_Execute addresses inputs by handles
    ''' 1 to 6 and outputs by handles 1 to 4.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Jalousie"
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 4
    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer


    ''' <summary>
    ''' Latched travel flags, set by a short key press, a target move or a shading move, and cleared
    ''' when FahrZeit passes or the opposite key is pressed.
    ''' </summary>
    Private GanzRauf As Boolean = False
    Private GanzRunter As Boolean = False
    ''' <summary>
    ''' True while a key is held; a held key keeps its relay on even after the latch has been
    ''' dropped.
    ''' </summary>
    Private RaufTasteVer As Boolean = False
    Private RunterTasteVer As Boolean = False
    Private AktuellePosition As Integer
    ''' <summary>
    ''' Slat tilt in milliseconds, from 0 up to LamKippzeit; an up movement raises it and a down
    ''' movement lowers it.
    ''' </summary>
    Private LammPosition As Integer
    ''' <summary>
    ''' Set to 500 ms after the first cycle of a key press; holding the key past it switches from
    ''' latched travel to jog mode (TastBetrieb).
    ''' </summary>
    Private TastenZeit As Date
    ''' <summary>
    ''' Time at which the current latched movement ends.
    ''' </summary>
    Private FahrZeit As Date
    Private LamFahrZeit As Date
    ''' <summary>
    ''' End of the switch-over pause that follows every relay stop.
    ''' </summary>
    Private Pause As Date
    Private StartPos As Integer
    Private LamStartPos As Integer
    ''' <summary>
    ''' Milliseconds of tilt per shading step, LamKippzeit / 4, so levels 0 to 4 span the whole tilt
    ''' time.
    ''' </summary>
    Private LamFaktor As Integer
    ''' <summary>
    ''' Travel position in milliseconds from the top: 0 is fully up and Gesamtlaufzeit is fully
    ''' down; the position output shows it divided by 100.
    ''' </summary>
    Private AktPosition As Integer
    ''' <summary>
    ''' While true, FB_Execute returns right after the pause check and leaves every output as last
    ''' written.
    ''' </summary>
    Private Umschaltpause As Boolean = False
    Private LetzteRichtAb As Boolean
    ''' <summary>
    ''' Desired slat tilt in milliseconds: the shading level 0 to 4 multiplied by LamFaktor.
    ''' </summary>
    Private SollBeschattung As Int16
    Private JalSollPos As Integer
    ''' <summary>
    ''' True while a move toward JalSollPos runs; it blocks a new target from starting and stops the
    ''' end of travel from snapping AktPosition to 0 or Gesamtlaufzeit.
    ''' </summary>
    Private SollPosFahren As Boolean
    Private TastBetrieb As Boolean
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private Gesamtlaufzeit As Integer
    Private LamKippzeit As Integer
    Private iWert As Integer
    ''' <summary>
    ''' Shared by up and down movements; it is set on the first cycle of whichever relay switches
    ''' on.
    ''' </summary>
    Private StartZeit As Date
    Private ZeitDiff_Millisek As Integer
    ''' <summary>
    ''' AbStart and AufStart are true from a movement's first cycle until its relay goes off; that
    ''' falling edge starts Umschaltpause.
    ''' </summary>
    Private AbStart As Boolean
    Private AufStart As Boolean
    Private AnzPos As Integer
    ''' <summary>
    ''' True while a shading tilt move runs; it stops the end of travel from resetting AktPosition
    ''' and is cleared once the move leaves the tilt range or the blind ends near the top.
    ''' </summary>
    Private Beschattung As Boolean = False
    ''' <summary>
    ''' Marks that the over-travel extension near the top has been applied, so it is not repeated on
    ''' each cycle.
    ''' </summary>
    Private ObereEndlage As Boolean = False

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Indexes Categories, so the member order must match that array's order.
    ''' </summary>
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

    ''' <summary>
    ''' Values count from 0; FB_Bildwechsel restarts at 30 and the members after it continue at 31,
    ''' 32 and so on.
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
    ''' Always reads 0 and discards any value written.
    ''' </summary>
    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the host's slots element by element into the 256-slot arrays, so more than 256 slots
    ''' would throw; VDF must already be set because the stored position is read back here and no
    ''' exception is caught.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P As FB_Interfaces.Lannetec.IFB.PV_Struct(), ByRef Out_P As FB_Interfaces.Lannetec.IFB.PV_Struct(), Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For p = 0 To IN_P.Length - 1
            m_IN(p) = IN_P(p)
        Next

        For p = 0 To Out_P.Length - 1
            m_Out(p) = Out_P(p)
        Next

        Dim handle As Integer
        handle = 3
        ' Restores the travel position from output handle 3, which FB_Execute fills with
        ' AktPosition / 100; e.g. a stored 150 resumes at 15000 ms.
        If m_Out(handle).Anzahl > 15 Then
            AktPosition = VDF.ReadInt(m_Out(handle).GR, m_Out(handle).PV)
            AktPosition = AktPosition * 100
        End If

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Each cycle reads and clamps the times, handles the pause after a stop, starts a target move,
    ''' evaluates both keys, ends latched moves whose time has passed, then drives the relays,
    ''' integrates position and tilt, and writes the displays. Key handling comes before the relay
    ''' stage so a press acts in the same cycle. Any exception is stored in p_ErrorString and the
    ''' cycle returns 0 like a normal one.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Dim handle As Integer
        Dim zusatzhandle As Integer

        Try
            If FB_Paused = True Then Exit Function

            handle = 1
            zusatzhandle = 1
            'Gesamtlaufzeit
            handle = 4
            ' A constant on the slot takes precedence over a linked process value; either is in
            ' units of 100 ms, e.g. 250 becomes 25000 ms.
            If Not m_IN(handle).Konstante Is Nothing AndAlso m_IN(handle).Konstante.Length > 0 Then
                Gesamtlaufzeit = m_IN(handle).Konstante
                Gesamtlaufzeit = Gesamtlaufzeit * 100
            ElseIf m_IN(handle).Anzahl = 16 Then
                Gesamtlaufzeit = VDF.ReadInt(m_IN(handle).GR, m_IN(handle).PV)
                Gesamtlaufzeit = Gesamtlaufzeit * 100
            End If
            ' Values under 2000 ms fall back to 30000 ms rather than to the lower bound; values
            ' above 300000 ms are capped.
            If Gesamtlaufzeit < 2000 Then
                Gesamtlaufzeit = 30000
            ElseIf Gesamtlaufzeit > 300000 Then
                Gesamtlaufzeit = 300000
            End If

            'Lamellenkippzeit bei Modus=1 Lamellenverstellzeit
            handle = 5
            If Not m_IN(handle).Konstante Is Nothing AndAlso m_IN(handle).Konstante.Length > 0 Then
                LamKippzeit = m_IN(handle).Konstante
                LamKippzeit = LamKippzeit * 100
            ElseIf m_IN(handle).Anzahl = 16 Then
                LamKippzeit = VDF.ReadInt(m_IN(handle).GR, m_IN(handle).PV)
                LamKippzeit = LamKippzeit * 100
            End If
            ' Tilt time is kept between 200 and 10000 ms.
            If LamKippzeit < 200 Then
                LamKippzeit = 200
            ElseIf LamKippzeit > 10000 Then
                LamKippzeit = 10000
            End If

            ' E.g. LamKippzeit 1500 gives LamFaktor 375 ms per shading step.
            LamFaktor = (LamKippzeit / 4)

            'Beschattung
            handle = 3
            ' Levels outside 0 to 4 are clamped first; with LamFaktor 375, level 2 gives a desired
            ' tilt of 750 ms.
            If m_IN(handle).Anzahl > 15 Then
                SollBeschattung = VDF.ReadInt(m_IN(handle).GR, m_IN(handle).PV)
                If SollBeschattung < 0 Then SollBeschattung = 0
                If SollBeschattung > 4 Then SollBeschattung = 4
                SollBeschattung = SollBeschattung * LamFaktor
            End If

            'wenn Umschalten, dann Pause
            If Umschaltpause = True Then
                ' Nothing else runs during the 500 ms pause; when it ends, a shading tilt starts
                ' once if the blind is more than an eighth of its travel down, no shading move is
                ' active and jog mode is off.
                If GetNow() > Pause Then
                    Umschaltpause = False

                    If (Beschattung = False) And (TastBetrieb = False) And (AktPosition > (Gesamtlaufzeit / 8)) Then
                        ' Tilt is corrected by running the motor for the difference; e.g. desired
                        ' 750 from a tilt of 300 runs up for 450 ms, and Beschattung keeps the
                        ' position from being reset when that short move ends.
                        If SollBeschattung > LammPosition Then
                            'rauf
                            FahrZeit = GetNow()
                            FahrZeit = FahrZeit.AddMilliseconds(SollBeschattung - LammPosition)
                            GanzRauf = True
                            Beschattung = True
                        End If
                        If SollBeschattung < LammPosition Then
                            'runter
                            FahrZeit = GetNow()
                            FahrZeit = FahrZeit.AddMilliseconds(LammPosition - SollBeschattung)
                            GanzRunter = True
                            Beschattung = True
                        End If
                    End If


                End If
                ' Exits on every pause cycle, including the one that ends the pause, so a shading
                ' move only drives the relays from the next cycle on.
                Exit Function
            Else
                'JalPos
                handle = 6
                ' Target position in units of 100 ms; values under 2000 ms or beyond the full
                ' travel count as no target and the input is written back to 0.
                If m_IN(handle).Anzahl > 15 Then
                    JalSollPos = VDF.ReadInt(m_IN(handle).GR, m_IN(handle).PV)
                    JalSollPos = JalSollPos * 100
                    If (JalSollPos < 2000) Or (JalSollPos > Gesamtlaufzeit) Then
                        JalSollPos = 0
                        VDF.WriteInt(m_IN(handle).GR, m_IN(handle).PV, 0, 0)
                    End If
                    ' Larger values are further down, so e.g. target 150 from AktPosition 10000
                    ' runs down for 15000 - 10000 = 5000 ms. A target against the current latched
                    ' direction only drops that latch in this cycle; the target move itself starts
                    ' on a later cycle.
                    If (JalSollPos > 0) And (SollPosFahren = False) Then
                        If JalSollPos > AktPosition Then
                            If RaufTasteVer = False Then
                                If GanzRauf = False Then
                                    'Soll liegt oberhalb Aktuell
                                    GanzRunter = True
                                    FahrZeit = GetNow()
                                    FahrZeit = FahrZeit.AddMilliseconds(JalSollPos - AktPosition)
                                    SollPosFahren = True
                                Else
                                    GanzRauf = False
                                End If
                            End If
                        ElseIf JalSollPos < AktPosition Then
                            If RunterTasteVer = False Then
                                If GanzRunter = False Then
                                    GanzRauf = True
                                    FahrZeit = GetNow()
                                    FahrZeit = FahrZeit.AddMilliseconds(AktPosition - JalSollPos)
                                    SollPosFahren = True
                                Else
                                    GanzRunter = False
                                End If
                            End If
                        End If
                    End If
                End If

            End If


            'Rauf
            handle = 1
            ' The first cycle of an up press latches travel to the top for AktPosition ms and
            ' cancels any target move by writing 0 back. Pressed during down travel, it only stops
            ' that travel; if the key is still held after the 500 ms pause, up travel starts. The
            ' key is ignored while the down key is held.
            If m_IN(handle).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(handle).GR, m_IN(handle).PV, m_IN(handle).Offset, 1) = 1 And RunterTasteVer = False Then
                    If GanzRunter = False Then
                        If RaufTasteVer = False Then
                            'Wenn Wert komplett runter, dann auf Tastbetrieb
                            If SollPosFahren = True Then
                                If m_IN(6).Anzahl > 15 Then
                                    VDF.WriteInt(m_IN(6).GR, m_IN(6).PV, 0, 0)
                                End If
                                SollPosFahren = False
                            End If

                            'Tasterbetrieb
                            iWert = 500
                            TastenZeit = GetNow()
                            TastenZeit = TastenZeit.AddMilliseconds(iWert)
                            RaufTasteVer = True
                            'kompl. Rauffahrzeit einberechnen
                            GanzRauf = True
                            FahrZeit = GetNow()
                            FahrZeit = FahrZeit.AddMilliseconds(AktPosition)

                        Else
                            'Taste wurde länger als xsek gedrückt gehalten
                            If GetNow() > TastenZeit Then
                                ' The latch is dropped so the relay now follows only RaufTasteVer,
                                ' i.e. the blind moves only while the key stays pressed.
                                GanzRauf = 0
                                TastBetrieb = True
                            End If
                        End If
                    End If
                    GanzRunter = 0
                    ObereEndlage = 0
                Else
                    RaufTasteVer = False
                End If
            End If
            'Rauf Position abgelaufen
            If GanzRauf = True Then
                If GetNow() > FahrZeit Then
                    TastBetrieb = False
                    GanzRauf = False
                    ObereEndlage = False
                    If (Beschattung = False) And (SollPosFahren = False) Then
                        AktPosition = 0
                    End If
                    If SollPosFahren = True Then
                        If m_IN(6).Anzahl > 15 Then
                            VDF.WriteInt(m_IN(6).GR, m_IN(6).PV, 0, 0)
                        End If
                        SollPosFahren = False
                    End If
                    'Wenn oberer Bereich, dann Positionszurücksetzung
                    If AktPosition < CInt(Gesamtlaufzeit / 10) Then
                        Beschattung = False
                    End If
                    handle = 3
                    If m_Out(handle).Anzahl > 15 Then
                        If AktPosition >= 0 Then
                            AnzPos = AktPosition / 100
                        End If
                        VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, AnzPos, 0)
                    End If
                End If
                'Überfahrschutz
                If Not Beschattung And Not SollPosFahren And Not ObereEndlage Then
                    If AktPosition < 1000 Then
                        FahrZeit = GetNow()
                        FahrZeit = FahrZeit.AddMilliseconds(AktPosition + 1500)
                        ObereEndlage = True
                    End If
                End If
            End If
            'runter
            handle = 2
            ' Mirrors the up key: a short press latches travel to the bottom for Gesamtlaufzeit -
            ' AktPosition ms, e.g. 30000 - 12000 = 18000 ms.
            If m_IN(handle).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(handle).GR, m_IN(handle).PV, m_IN(handle).Offset, 1) = 1 And RaufTasteVer = False Then
                    If GanzRauf = False Then
                        If RunterTasteVer = False Then
                            'Wenn Wert komplett runter, dann auf Tastbetrieb
                            If SollPosFahren = True Then
                                If m_IN(6).Anzahl > 15 Then
                                    VDF.WriteInt(m_IN(6).GR, m_IN(6).PV, 0, 0)
                                End If
                                SollPosFahren = False
                            End If

                            iWert = 500
                            TastenZeit = GetNow()
                            TastenZeit = TastenZeit.AddMilliseconds(iWert)
                            RunterTasteVer = True

                            GanzRunter = True
                            FahrZeit = GetNow()
                            FahrZeit = FahrZeit.AddMilliseconds(Gesamtlaufzeit - AktPosition)
                        Else
                            'Taste wurde länger als xsek gedrückt gehalten
                            If GetNow() > TastenZeit Then
                                GanzRunter = False
                                TastBetrieb = True
                            End If
                        End If
                    End If
                    GanzRauf = False
                    ObereEndlage = 0
                Else
                    RunterTasteVer = False
                End If
            End If
            'Runter Position abgelaufen
            If GanzRunter = True Then
                If GetNow() > FahrZeit Then
                    GanzRunter = False
                    TastBetrieb = False
                    If (Beschattung = False) And (SollPosFahren = False) Then
                        AktPosition = Gesamtlaufzeit
                    End If
                    If SollPosFahren = True Then
                        If m_IN(6).Anzahl > 15 Then
                            VDF.WriteInt(m_IN(6).GR, m_IN(6).PV, 0, 0)
                        End If
                        SollPosFahren = False
                    End If
                    handle = 3
                    If m_Out(handle).Anzahl > 15 Then
                        ' AnzPos keeps its previous value when the position is 0 or 1.
                        If AktPosition > 1 Then
                            AnzPos = AktPosition / 100
                        End If
                        VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, AnzPos, 0)
                    End If
                End If
            End If

            'Jalousie auf
            handle = 1
            ' The up relay is on while latched or while the key is held; the first cycle stores
            ' start time, position and tilt, and later cycles subtract the elapsed time, e.g.
            ' start 12000 after 3000 ms gives 9000.
            If m_Out(handle).Anzahl > 0 Then
                If GanzRauf = True Or RaufTasteVer = True Then
                    'Jalousie auf
                    VDF.WriteBitB(m_Out(handle).GR, m_Out(handle).PV, m_Out(handle).Offset, 1, 1, 0)
                    LetzteRichtAb = False
                    If AufStart = False Then
                        StartZeit = GetNow()
                        StartPos = AktPosition
                        LamStartPos = LammPosition
                        AufStart = True
                    End If
                    ZeitDiff_Millisek = GetNow().Subtract(StartZeit).TotalMilliseconds
                    AktPosition = StartPos - ZeitDiff_Millisek


                    ' The first LamKippzeit - LamStartPos ms of an up move tilt the slats; e.g.
                    ' tilt time 1500 from 500 gives 1000 ms of tilting, after which Beschattung is
                    ' cleared.
                    If ZeitDiff_Millisek <= LamKippzeit - LamStartPos Then
                        If LammPosition < LamKippzeit Then
                            LammPosition = LamStartPos + ZeitDiff_Millisek
                        End If
                    Else
                        Beschattung = False
                    End If

                    If AktPosition < 0 Then AktPosition = 0

                    handle = 3
                    If m_Out(handle).Anzahl > 15 Then
                        If AktPosition >= 0 Then
                            AnzPos = CShort(AktPosition / 100)
                        End If
                        VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, AnzPos, 0)
                    End If
                Else
                    ' Relay off; the first off cycle after a movement starts the 500 ms
                    ' switch-over pause.
                    VDF.WriteBitB(m_Out(handle).GR, m_Out(handle).PV, m_Out(handle).Offset, 1, 0, 0)
                    If AufStart = True Then
                        Umschaltpause = True
                        iWert = 500
                        Pause = GetNow()
                        Pause = Pause.AddMilliseconds(iWert)
                        AufStart = False
                    End If
                End If
            End If

            'Jalousie ab
            handle = 2
            ' The down relay mirrors the up relay: position grows with the elapsed time and is
            ' capped at Gesamtlaufzeit.
            If m_Out(handle).Anzahl > 0 Then
                If GanzRunter = True Or RunterTasteVer = True Then
                    VDF.WriteBitB(m_Out(handle).GR, m_Out(handle).PV, m_Out(handle).Offset, 1, 1, 0)
                    LetzteRichtAb = True
                    'Jalousie ab
                    If AbStart = False Then
                        StartZeit = GetNow()
                        StartPos = AktPosition
                        LamStartPos = LammPosition
                        AbStart = True
                    End If

                    ZeitDiff_Millisek = GetNow().Subtract(StartZeit).TotalMilliseconds
                    AktPosition = StartPos + ZeitDiff_Millisek


                    ' Tilt falls during the first LamStartPos ms of a down move, e.g. from 750 to
                    ' 0 over 750 ms.
                    If ZeitDiff_Millisek <= LamStartPos Then
                        If LammPosition > 0 Then
                            LammPosition = LamStartPos - ZeitDiff_Millisek
                        End If
                    Else
                        Beschattung = False
                    End If

                    If AktPosition > Gesamtlaufzeit Then AktPosition = Gesamtlaufzeit

                    handle = 3
                    If m_Out(handle).Anzahl > 15 Then
                        If AktPosition > 1 Then
                            AnzPos = CShort(AktPosition / 100)
                        End If
                        VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, AnzPos, 0)
                    End If
                Else
                    VDF.WriteBitB(m_Out(handle).GR, m_Out(handle).PV, m_Out(handle).Offset, 1, 0, 0)
                    If AbStart = True Then
                        Umschaltpause = True
                        iWert = 500
                        Pause = GetNow()
                        Pause = Pause.AddMilliseconds(iWert)
                        AbStart = False
                    End If
                End If
            End If

            'Lamellenposition
            handle = 4
            ' Shade display is the tilt divided by LamFaktor, e.g. 750 / 375 = 2; within the top
            ' 1000 ms of travel it writes 5 instead.
            If m_Out(handle).Anzahl > 15 Then
                If AktPosition > 1000 Then
                    If LammPosition < 0 Then LammPosition = 0
                    If LammPosition > LamKippzeit Then LammPosition = LamKippzeit
                    VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, CShort(LammPosition / LamFaktor), 0)
                Else
                    VDF.WriteInt(m_Out(handle).GR, m_Out(handle).PV, 5, 0)
                End If
            End If

        Catch ex As Exception
            ' Only the exception text is kept; fields already changed in this cycle stay changed.
            p_ErrorString = ex.ToString
        End Try

    End Function

    ''' <summary>
    ''' TickCount mod 1000 captured right when DateTime.Now's second changes; later readings
    ''' subtract it to get milliseconds into the current second.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    Private MilliSeconds_initialized As Boolean

    ''' <summary>
    ''' Runs once per instance and only on Windows CE; it spins until the second changes, which can
    ''' block the first GetNow call for up to a second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If MilliSeconds_initialized = True Then Exit Sub
        MilliSeconds_initialized = True

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim c1 As Integer = 0
            Dim c2 As Integer = 0
            c1 = DateAndTime.Now.Second
            c2 = c1
            Do While c2 = c1
                c2 = DateAndTime.Now.Second
            Loop

            ' TickCount turns negative after passing Int32.MaxValue and Mod keeps that sign, so
            ' 1000 is added.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000

        End If
    End Sub

    ''' <summary>
    ''' E.g. TickCount mod 1000 = 200 with offset 700 gives 1000 + 200 - 700 = 500 ms into the
    ''' second; the result is clamped to 0 through 999.
    ''' </summary>
    Private Overloads Function Milliseconds() As Integer
        Dim ms As Integer
        ms = Environment.TickCount Mod 1000
        If ms < 0 Then ms += 1000

        If ms >= MilliSeconds_offset Then
            Milliseconds = ms - MilliSeconds_offset
        Else
            Milliseconds = 1000 + ms - MilliSeconds_offset
        End If
        If Milliseconds < 0 Then
            Milliseconds = 0
        ElseIf Milliseconds > 999 Then
            Milliseconds = 999
        End If

    End Function

    ''' <summary>
    ''' On Windows CE the tick-derived millisecond count is added to DateTime.Now, giving the timing
    ''' deltas in FB_Execute sub-second steps; elsewhere DateTime.Now is returned as is.
    ''' </summary>
    Public Function GetNow() As Date

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim ttt As DateTime = DateTime.Now
            ttt = ttt.AddMilliseconds(Milliseconds)
            Return ttt
        Else
            Return DateTime.Now
        End If

    End Function

    ''' <summary>
    ''' Has an empty body, so it returns 0 and leaves its arguments unchanged.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P As FB_Interfaces.Lannetec.IFB.PV_Struct(), ByRef Out_P As FB_Interfaces.Lannetec.IFB.PV_Struct(), ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes and keeps the square root rounded to an Integer, e.g. "AB" gives 65
    ''' + 66 = 131, sqrt about 11.45, result "11"; an empty string gives "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim i As Integer
        Dim Summe As Integer

        If t.Length = 0 Then
            FB_CRC = ""
            Exit Function
        End If

        For i = 0 To t.Length - 1
            Summe = Summe + Asc(t.Substring(i, 1))
        Next

        Summe = Math.Sqrt(Summe)
        FB_CRC = Summe.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Input types per Index: 0 and 1 are bits, 2 to 5 integers, and any other Index falls back to
    ''' BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0, 1
                    Return "BIT"
                Case 2, 3
                    Return "INT"
                Case 4, 5
                    Return "INT"
            End Select

            Return "BIT"
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 to 3 report 2 and every other Index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3
                    Return 2
                Case 4, 5
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name; Index n here is the slot FB_Execute reads as handle n +
    ''' 1, e.g. Index 3 "Up/Down time span" is handle 4.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.control)
                Case 0
                    Return "Up"
                Case 1
                    Return "Down"
                Case 2
                    Return "Shade 0-4"
                Case 3
                    Return "Up/Down time span"
                Case 4
                    Return "Shade time span"
                Case 5
                    Return "Desired pos."
            End Select
            Return ""

        End Get
    End Property

    ''' <summary>
    ''' Returns the fixed count of 6 inputs.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
            End Select

            Return "BIT"
        End Get
    End Property

    ''' <summary>
    ''' As with inputs, Index n is output handle n + 1, e.g. "Position" at Index 2 is handle 3.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Up"
                Case 1
                    Return "Down"
                Case 2
                    Return "Position"
                Case 3
                    Return "Shade pos."
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 1 report 1 and every other Index reports 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case 2, 3
                    Return 0
            End Select
            Return 0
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

    ''' <summary>
    ''' Returns FB_Zyklisch, value 1, so FB_Execute is meant to run cyclically.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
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
    ''' Language 0 gives the German text; every other value gives the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Jalousie Steuerung"
                Case 1
                    Return "jalousie control"
            End Select
            Return "jalousie control"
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

    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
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
    ''' The Form argument is ignored; one stored object is shared across all Form values.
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
    ''' Must be set before FB_Init and FB_Execute; a missing VDF makes FB_Execute fail into
    ''' p_ErrorString, while FB_Init throws to the caller.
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

    ''' <summary>
    ''' Order must match CategorieType, e.g. CategorieType.control is 8 and selects "control".
    ''' </summary>
    Dim Categories As String() = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Dim m_MainForm As Object

End Class
