' Tracks production time and downtime per shift on a machine and derives OEE figures from them.
' FB_Init copies the parameter tables into m_IN and m_Out. It then either restores the current
' shift's counters from the first output array or zeroes that array and stamps a new shift start.
' Each FB_Execute call reads production status, downtime reason bits and the shift number, adds
' elapsed seconds to the production or stop counters whenever the second changes, and on each new
' minute refreshes the shift summary through Top10_Update, OEE_Eing_lesen and OEE_Berechnung. A
' shift or date change archives the ending shift into row 4 and restarts the new row from zero;
' all of this state lives in class fields, so FB_Init must run before FB_Execute.
Option Strict Off
Option Explicit On
Imports FB_Interfaces.Lannetec
''' <summary>
''' The slot numbers used in m_IN and m_Out run one above the description indices, e.g. input slot 1
''' is "Prod. status" (description index 0) and output slot 13 is "Error No." (index 12); slot 0 of
''' either table is not read anywhere in the class.
''' </summary>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Dim m_VDF As FB_Interfaces.Lannetec.IVDF
    Dim m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Dim m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Dim m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Exposed through FB_Timeout; nothing in the class reads it otherwise.
    ''' </summary>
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
    ' E/A-Tabellen für das Modul 
    Dim m_IN(255) As PV_Struct
    Dim m_Out(255) As PV_Struct

    Dim m_Name As String = "CALLARO FB OEE_PT_4S"
    ''' <summary>
    ''' Ten input descriptions (indices 0 to 9) and thirteen output descriptions (0 to 12) match
    ''' these counts.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 10
    Dim m_Out_Parameter_Length As Integer = 13
    ''' <summary>
    ''' Second, day and minute seen at the last tick; FB_Execute compares them with the clock to
    ''' detect a new second, a new date and a new minute.
    ''' </summary>
    Dim Seku_Speicher As Integer
    Dim Tag_Speicher As Int16
    Dim Minu_Speicher As Int16
    Dim Seku_Zaehler_AktStatus As Integer
    ''' <summary>
    ''' Current parameter slot, reassigned before each access, so a value left over from earlier
    ''' code must never be relied on.
    ''' </summary>
    Dim Eingang As Int16
    Dim Ausgang As Int16

    ' Neustart-Flag
    Dim Neustart As Boolean = False
    ''' <summary>
    ''' Rows 0 to 3 are the shifts and row 4 the last finished shift; column 0 collects stop seconds
    ''' with no reason confirmed yet, columns 1 to 64 one per reason bit, column 65 the short stops
    ''' moved out of column 0.
    ''' </summary>
    Dim iStillstZaehler(4, 65) As Integer               'Stillstandszaehler in Sekunden
    Dim iStillStSumme As Integer                        'Allgemeiner Stillstandszähler Addition einzelner Gründe
    ''' <summary>
    ''' Held in seconds; Top10_Update converts it to minutes when writing word 32, and FB_Execute
    ''' writes it raw to words 132/133 of the first output array.
    ''' </summary>
    Dim iStillStGesSum(4) As Integer                    'Gesamtsumme Stillstandszähler für Variable mit Zaehlung in Minuten
    ''' <summary>
    ''' Reason number last confirmed through input 4, 0 for none; a change away from 0 is what moves
    ''' the unassigned seconds into the chosen reason.
    ''' </summary>
    Dim StillStGrundSpeicher As Int16
    ''' <summary>
    ''' Shift whose counters are being filled; when Schicht differs from it, the shift change block
    ''' runs.
    ''' </summary>
    Dim Schichtspeicher As Int16
    Dim Schicht As Int16 = 0
    ''' <summary>
    ''' These five arrays hold each row's start stamp; they are written to words 140 to 144 of the
    ''' first output array and to words 40 to 43 of the row's summary.
    ''' </summary>
    Dim SchiBegTag(4) As Short                    'Schichtbeginn Tag
    Dim SchiBegMonat(4) As Short                    'Schichtbeginn Monat
    Dim SchiBegStunde(4) As Short                   'Schichtbeginn Stunde
    Dim SchiBegMinute(4) As Short                   'Schichtbeginn Minute
    Dim SchiBegSek(4) As Short                      'Schichtbeginn Sekunde
    ''' <summary>
    ''' Seconds since midnight at shift start, on the same basis as DateAndTime.Timer, so Timer
    ''' minus this value is the shift's elapsed time; a negative difference means midnight has
    ''' passed and 86400 is added.
    ''' </summary>
    Dim SchichtBegSek As Integer
    ''' <summary>
    ''' Set by the first real shift change and not cleared anywhere in the class, after which a date
    ''' change alone no longer ends a shift.
    ''' </summary>
    Dim Schichtwechsel As Boolean = False
    ''' <summary>
    ''' Production seconds per row, written to words 134/135 and converted to minutes for the
    ''' summary and the OEE figures.
    ''' </summary>
    Dim iProdZaehler(4) As Integer                        'Produktionszählung in Sekunden
    Dim iProdSumme As Integer                           'Allgemeiner Produktionszähler Summenbildung zur position Range
    ''' <summary>
    ''' Production status of the previous call, used only to detect a flip.
    ''' </summary>
    Dim ProdStatSpeicher As Boolean
    ''' <summary>
    ''' Gates both the start-up wait and the picture switching in FB_Execute.
    ''' </summary>
    Dim VOKVERS_OK As Boolean = False
    ''' <summary>
    ''' Stays False until bit 0 of the value at group 999, index 988 is seen set; until then
    ''' FB_Execute returns early.
    ''' </summary>
    Dim CALROZOHochlaufFertig As Boolean = False

    ''' <summary>
    ''' Picture number that was showing before the stop picture was forced, or -1 when none is
    ''' saved.
    ''' </summary>
    Dim iAktBild As Int16 = -1
    ''' <summary>
    ''' Latch per reason bit, indexed by bit position minus one, so FB_Execute can tell an older
    ''' pressed reason from the newest one.
    ''' </summary>
    Dim iStillstBit(64) As Boolean
    Dim iStillstBild As Int16

    ''' <summary>
    ''' Reused buffer for Top10_Update; cleared after each sort so the next call starts with exactly
    ''' 65 fresh entries.
    ''' </summary>
    Dim Sort_Array As New ArrayList
    ''' <summary>
    ''' True while an unassigned stop has lasted no longer than ShortDownTime seconds; such a stop
    ''' is booked to column 65 when production resumes instead of waiting for a reason.
    ''' </summary>
    Dim KurzzeitStillstand As Boolean = False
    ''' <summary>
    ''' Per-row OEE inputs read by OEE_Eing_lesen; row 4 is never filled there, since that method
    ''' writes only the row of Schicht.
    ''' </summary>
    Dim ToOpTime(4) As Integer
    Dim LoadingTime(4) As Integer
    Dim TheorOut(4) As Integer
    Dim ActualOut(4) As Integer
    Dim GoodOut(4) As Integer
    ''' <summary>
    ''' Error code written to output slot 13: 0 none, 1 no operating time, 3 theoretical output not
    ''' above 0, 4 actual above theoretical, 5 good above actual.
    ''' </summary>
    Dim InputError As Integer
    Dim ShortDownTime As Integer

    ''' <summary>
    ''' Member ordinals must match the positions in Categories, since IN_Parameter_Description looks
    ''' up that array with a member of this enum.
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
        controlling
        handling_input_ass
    End Enum

    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Dim StartTime As DateTime

    '// Fehlerstring für Menü-Routine + Funktion
    Public Property FB_ErrorText() As String _
        Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            ' Holds the text of the last exception caught in FB_Execute, including its stack
            ' trace.
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    Dim AktSeku As Int16
    Dim AktStatus As Integer
    Dim DifSek As Int16
    Dim hWort As Int16
    Dim lWort As Int16
    Dim Wert As Integer
    Dim inx As Integer
    Dim widx As Integer
    ''' <summary>
    ''' Last word index scanned in the reason input; starts at 1, so two words, and is recalculated
    ''' only when the configured bit count is not 32.
    ''' </summary>
    Dim anzWorte As Integer = 1
    Dim RestMin As Integer = 0
    Dim RestSek As Integer = 0
    ''' <summary>
    ''' Number of reason bits read from input slot 3, capped at 64.
    ''' </summary>
    Dim MaxStillsBit As Integer = 32
    Dim KeinStillsBit As Boolean = True
    Dim ProdStatus As Boolean
    ''' <summary>
    ''' Column that receives stop seconds on each tick; 0 while the stop has no confirmed reason.
    ''' </summary>
    Dim Stillstandsgrund As Int16
    ''' <summary>
    ''' Raised by a production flip, a reason confirmation or a shift change, and turned into a
    ''' write of 1 to output slot 6 at the next second tick.
    ''' </summary>
    Dim ChangeInStatus As Boolean = False
    ''' <summary>
    ''' Bit position (1-based) of the most recently latched reason bit; input 4 copies it into
    ''' Stillstandsgrund.
    ''' </summary>
    Dim letzStillstGrund As Integer

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property


    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the parameter tables, evaluates the saved configuration values, takes the current
    ''' shift, then either resumes from the saved counters or resets the first output array and
    ''' stamps a new shift start.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        ' Local flag that shadows the field of the same name; it becomes True only when saved
        ' counters were restored, which skips the reset block below.
        Dim Helper As Boolean = False
        Dim i As Integer
        Dim t1, t2, StillstWert, PU1, PU2, PU3, PV1, PV2, PV3 As Integer

        For t1 = 0 To IN_P.Length - 1
            m_IN(t1) = IN_P(t1)
        Next
        For t2 = 0 To Out_P.Length - 1
            m_Out(t2) = Out_P(t2)
        Next

        ' Clock snapshot, so the first FB_Execute counts nothing until the second, minute or day
        ' has actually moved on.
        Seku_Speicher = Second(Now)
        Tag_Speicher = Day(Now)
        Minu_Speicher = Minute(Now)

        'Read config variable
        Neustart = False
        'Get old config variables
        PU1 = VDF.ReadInt(999, 991)
        PU2 = VDF.ReadInt(999, 992)
        PU3 = VDF.ReadInt(999, 993)
        PV1 = VDF.ReadInt(999, 994)
        PV2 = VDF.ReadInt(999, 995)
        PV3 = VDF.ReadInt(999, 996)
        'Versionsabfrage
        If PU1 >= 11 And PV1 > 4 Then VOKVERS_OK = True
        If PU1 >= 11 And PU2 > 0 Then VOKVERS_OK = True
        If PU1 >= 11 And PU3 > 0 Then VOKVERS_OK = True

        ' Read Shift Data
        Eingang = 2
        ' A shift input narrower than 8 bits counts as absent and shift 0 is used; read values
        ' above 3 fold into 3.
        If m_IN(Eingang).Anzahl > 7 Then
            Schicht = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
            If Schicht > 3 Then Schicht = 3
        Else
            Schicht = 0
        End If
        Schichtspeicher = Schicht

        ' Timer Werte auslesen
        Ausgang = 1
        ' Restore happens only when the saved shift, day and month in words 139 to 141 all match
        ' the present ones, so a restart during shift 1 on the 12th resumes its counts, while a
        ' restart on the 13th or in another shift resets.
        If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then
            If VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 139) = Schicht Then
                If VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 140) = Day(Now) Then
                    If VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 141) = Month(Now) Then
                        Helper = True
                        Dim iLowWord As Integer
                        Dim iHighWord As Integer
                        ' Words 0 to 131 hold the 66 reason counters as word pairs, first word at
                        ' 2*i; Int16ToInt32 puts that first word into the lower half of the
                        ' result.
                        For i = 0 To 65
                            iLowWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, i * 2)
                            iHighWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, (i * 2) + 1)
                            iStillstZaehler(Schicht, i) = Int16ToInt32(StillstWert, iLowWord, iHighWord)
                        Next
                        ' Words 132/133 carry the stop total and 134/135 the production seconds,
                        ' in the same two-word layout.
                        iLowWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 132)
                        iHighWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 133)
                        iStillStGesSum(Schicht) = Int16ToInt32(StillstWert, iLowWord, iHighWord)
                        iLowWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 134)
                        iHighWord = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 135)
                        iProdZaehler(Schicht) = Int16ToInt32(StillstWert, iLowWord, iHighWord)
                        SchiBegTag(Schicht) = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 140)
                        SchiBegMonat(Schicht) = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 141)
                        SchiBegStunde(Schicht) = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 142)
                        SchiBegMinute(Schicht) = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 143)
                        SchiBegSek(Schicht) = VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 144)
                        ' E.g. a saved start of 06:30:15 gives 6*3600 + 30*60 + 15 = 23415 seconds
                        ' after midnight.
                        SchichtBegSek = SchiBegStunde(Schicht) * 3600 + SchiBegMinute(Schicht) * 60 + SchiBegSek(Schicht)
                    End If
                End If
            End If
        End If

        ' Reset 
        If Helper = False Then
            If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then
                For i = 0 To 65
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, i * 2, 0)    'Stillstandsgründe eintragen
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, i * 2 + 1, 0)    'Stillstandsgründe eintragen
                Next
            End If
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 130, 0)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 131, 0)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 132, 0)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 133, 0)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 134, 0)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 135, 0)
            Dim jetzt As Date = Now
            SchiBegTag(Schicht) = Day(jetzt)
            SchiBegMonat(Schicht) = Month(jetzt)
            SchiBegStunde(Schicht) = Hour(jetzt)
            SchiBegMinute(Schicht) = Minute(jetzt)
            SchiBegSek(Schicht) = Second(jetzt)
            ' Timer gives the seconds since midnight as a Double; the assignment to Integer rounds
            ' it.
            SchichtBegSek = Microsoft.VisualBasic.DateAndTime.Timer
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 139, Schicht)
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 140, SchiBegTag(Schicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 141, SchiBegMonat(Schicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 142, SchiBegStunde(Schicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 143, SchiBegMinute(Schicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 144, SchiBegSek(Schicht))
        End If
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs the stages in a fixed order: start-up wait, production status, short-stop check, reason
    ''' bits, picture switching, reason confirmation, shift change, second tick and minute tick. Any
    ''' exception ends the call with its text stored in p_ErrorString.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            'Wenn Pausefunktion aktiv ==> raus !!!
            If FB_Paused = -1 Then Exit Function

            'CALROZO Reset, Init Zeigvariablen
            If VOKVERS_OK = True And CALROZOHochlaufFertig = False Then
                Dim Hwert As Object = VDF.ReadInt(999, 988)
                If (Hwert And 1) = 1 Then CALROZOHochlaufFertig = True
                Exit Function
            End If

            ' Auslesen Produktionsstatus
            Eingang = 1
            ' The production status input must be exactly one bit wide; its value is mirrored on
            ' output slot 7.
            If m_IN(Eingang).Anzahl = 1 Then
                If VDF.ReadBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, 1) = 1 Then
                    ProdStatus = True
                    Ausgang = 7
                    If m_Out(Ausgang).Anzahl = 1 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1, 0)
                Else
                    ProdStatus = False
                    Ausgang = 7
                    If m_Out(Ausgang).Anzahl = 1 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 0, 0)
                End If
            End If

            ' Auslesen Kurzzeit-Verlustzeit
            Eingang = 6
            ShortDownTime = 0
            ' A non-empty constant takes precedence over a memory address; a memory source needs
            ' at least 16 bits, otherwise ShortDownTime stays 0 and no stop is treated as short.
            If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                ShortDownTime = m_IN(Eingang).Konstante
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                ShortDownTime = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
            End If
            ' Evaluated only while stopped without a confirmed reason; with ShortDownTime 120 the
            ' flag stays True through 120 unassigned seconds and drops once column 0 passes 120.
            ' While producing, the flag keeps its last value for the booking further down.
            If ProdStatus = False And ShortDownTime > 0 And Stillstandsgrund = 0 Then
                If iStillstZaehler(Schicht, 0) <= ShortDownTime Then
                    KurzzeitStillstand = True
                Else
                    KurzzeitStillstand = False
                End If
            End If

            ' Produktionsstatus ausgeben
            Ausgang = 4
            If m_Out(Ausgang).Anzahl > 0 Then
                ' Output slot 4 is set while stopped with no reason once the stop is no longer
                ' short; during a short stop it is left as it was, and every other state clears
                ' it.
                If ProdStatus = False And Stillstandsgrund = 0 Then
                    If KurzzeitStillstand = False Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 0, 0)
                End If
            End If

            ' Statusänderung ausgeben
            If ProdStatSpeicher <> ProdStatus Then
                ChangeInStatus = True
                ProdStatSpeicher = ProdStatus
                Ausgang = 5
                If m_Out(Ausgang).Anzahl > 7 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 8, 0, 0)            'Statusänderung
            End If

            ' Check OEE State
            ' Check whether Bit or Bit-Array
            Eingang = 3                                     'Eingang 3 Eingabe Stillstandsgrund
            If m_IN(Eingang).Anzahl > 0 Then
                MaxStillsBit = m_IN(Eingang).Anzahl
                If MaxStillsBit > 64 Then MaxStillsBit = 64
                ' E.g. 64 bits give 64/16 - 1 = 3, so words 0 to 3 are scanned, and 16 bits give
                ' 0; exactly 32 bits keep the present value, initially 1, which covers two words.
                If MaxStillsBit <> 32 Then
                    If MaxStillsBit > 15 Then
                        anzWorte = (MaxStillsBit / 16) - 1
                    Else
                        anzWorte = 0
                    End If
                End If
                If ProdStatus = False Then
                    KeinStillsBit = True
                    ' Words whose address would reach 256 or beyond are skipped.
                    For widx = 0 To anzWorte
                        If m_IN(Eingang).PV + widx < 256 Then
                            For inx = 1 To MaxStillsBit
                                ' The bit offset within word widx is inx-1 minus 16 for each
                                ' preceding word.
                                If VDF.ReadBitB(m_IN(Eingang).GR, m_IN(Eingang).PV + widx, inx - 1 - (widx * 16), 1) = 1 Then
                                    KeinStillsBit = False
                                    ' A set bit that is already latched but is not the latest
                                    ' reason is cleared in memory and unlatched, so when a second
                                    ' reason is pressed the older one drops out and the newer one
                                    ' becomes letzStillstGrund.
                                    If iStillstBit(inx - 1) = True And letzStillstGrund <> inx Then
                                        VDF.WriteBitB(m_IN(Eingang).GR, m_IN(Eingang).PV + widx, inx - 1 - (widx * 16), 1, 0, 0)
                                        iStillstBit(inx - 1) = False
                                    Else
                                        iStillstBit(inx - 1) = True
                                        letzStillstGrund = inx
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' If every reason bit was cleared after a reason had been confirmed, the stop
                    ' falls back to unassigned and output slot 5 is written with 0.
                    If Stillstandsgrund > 0 And KeinStillsBit = True Then
                        iStillstBit(Stillstandsgrund - 1) = False
                        letzStillstGrund = 0
                        Stillstandsgrund = 0
                        Ausgang = 5
                        If m_Out(Ausgang).Anzahl > 7 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 8, Stillstandsgrund, 0)            'Rücksetzen Stillstandsgrund nach Produktionsstart
                    End If
                Else
                    Eingang = 3
                    For widx = 0 To anzWorte
                        ' Once production runs, any leftover reason word is cleared and the reason
                        ' state reset; a pending set-reason bit on input 4 is cleared as well.
                        If VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV + widx) <> 0 Then 'Produktion wieder aufgenommen, Reset Stillstandsgrund
                            VDF.WriteInt(m_IN(Eingang).GR, m_IN(Eingang).PV + widx, 0, 0)
                            iStillstBit(letzStillstGrund - 1) = False
                            letzStillstGrund = 0
                            StillStGrundSpeicher = 0
                            Stillstandsgrund = 0
                        End If
                    Next
                    Eingang = 4
                    If m_IN(Eingang).Anzahl = 1 Then
                        If VDF.ReadBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, 1) = 1 Then VDF.WriteBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, 1, 0, 0)
                    End If
                End If
            Else
                ' With no reason bits configured the call ends here, so picture switching, shift
                ' handling and all counting never run in that configuration.
                MaxStillsBit = 0
                Exit Function
            End If

            ' Bildnummer
            If KurzzeitStillstand = False Then
                If ProdStatus = False And Stillstandsgrund = 0 Then
                    ' This local Eingang shadows the field for this block only.
                    Dim Eingang As Object = 5
                    iStillstBild = -1
                    If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                        iStillstBild = CInt(m_IN(Eingang).Konstante) 'Read the constant value
                    ElseIf m_IN(Eingang).Anzahl > 15 Then
                        iStillstBild = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
                    End If
                    If iStillstBild >= 0 And iStillstBild <= 9999 Then
                        If VOKVERS_OK = True Then
                            If iStillstBild <> VDF.ReadInt(999, 990) Then
                                iAktBild = VDF.ReadInt(999, 990)
                                VDF.WriteInt(999, 990, iStillstBild, 0)
                            End If
                        End If
                    End If
                Else
                    If iStillstBild >= 0 And iStillstBild <= 9999 Then
                        If VOKVERS_OK = True Then
                            If VDF.ReadInt(999, 990) <> iAktBild Then
                                ' Only saved values above 0 are written back, so a saved picture 0
                                ' stays unrestored.
                                If iAktBild > 0 Then
                                    VDF.WriteInt(999, 990, iAktBild, 0)
                                    iAktBild = -1
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' While stopped, the set-reason bit on input 4 confirms the latest latched reason and
            ' is cleared right away, so each press is handled once.
            If ProdStatus = False Then
                Eingang = 4
                If m_IN(Eingang).Anzahl = 1 Then
                    If VDF.ReadBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, 1) = 1 Then
                        ' With no latched bit letzStillstGrund is 0, so confirming leaves the stop
                        ' unassigned.
                        Stillstandsgrund = letzStillstGrund
                        VDF.WriteBitB(m_IN(Eingang).GR, m_IN(Eingang).PV, m_IN(Eingang).Offset, 1, 0, 0)            'Stillstandsgrund für 1 Minute aufnehmen
                        If StillStGrundSpeicher <> Stillstandsgrund Then
                            ' Only the first reason of a stop takes over the unassigned seconds:
                            ' 95 seconds in column 0 and 0 in column 7 give 95 in column 7 and 0
                            ' in column 0, and words 0/1 are zeroed. Switching between two reasons
                            ' moves nothing.
                            If StillStGrundSpeicher = 0 Then
                                iStillstZaehler(Schicht, Stillstandsgrund) = iStillstZaehler(Schicht, Stillstandsgrund) + iStillstZaehler(Schicht, 0)
                                iStillstZaehler(Schicht, 0) = 0
                                Ausgang = 1
                                If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 132 Then
                                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 0, 0)
                                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 1, 0)
                                End If
                            End If
                            ChangeInStatus = True
                            StillStGrundSpeicher = Stillstandsgrund
                            Ausgang = 5
                            If m_Out(Ausgang).Anzahl > 7 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 8, Stillstandsgrund, 0)         'Stillstandsstatusänderung
                        End If
                    End If
                End If
            Else
                ' When production resumes after a confirmed reason, all reason words are cleared
                ' and the reason state is reset.
                If StillStGrundSpeicher > 0 Then  'Produktion wieder star Reset Stillstandsgrund
                    Eingang = 3                         'Produktionsstart Reset Stillstandsgrund
                    For widx = 0 To anzWorte
                        VDF.WriteInt(m_IN(Eingang).GR, m_IN(Eingang).PV + widx, 0, 0)           'Stillstandsgrund für 1 Minute aufnehmen
                    Next
                    If letzStillstGrund > 0 Then iStillstBit(letzStillstGrund - 1) = False
                    letzStillstGrund = 0
                    StillStGrundSpeicher = 0
                    Stillstandsgrund = 0
                Else
                    ' A short stop that ended with production has its unassigned seconds moved to
                    ' column 65: 40 seconds in column 0 and 200 in column 65 give 240 and 0. Words
                    ' 130/131 receive the new total and words 0/1 the zero.
                    If KurzzeitStillstand = True Then
                        If iStillstZaehler(Schicht, 0) > 0 Then
                            iStillstZaehler(Schicht, 65) = iStillstZaehler(Schicht, 65) + iStillstZaehler(Schicht, 0)
                            iStillstZaehler(Schicht, 0) = 0
                            Ausgang = 1
                            If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then  'Tabellenlänge prüfen ob Eintrag möglich
                                Wert = iStillstZaehler(Schicht, 65)
                                Int32ToInt16(Wert, hWort, lWort)
                                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 130, hWort)
                                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 131, lWort)
                                Wert = iStillstZaehler(Schicht, 0)
                                Int32ToInt16(Wert, hWort, lWort)
                                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 0, hWort)
                                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 1, lWort)
                            End If
                        End If
                        KurzzeitStillstand = False
                    End If
                End If
            End If
            '*******************************************************
            ' Check Shift Change
            Eingang = 2  'Eingang 2 Eingabe Schichtnummer
            ' The shift number is read on every call, with the same width rule and clamp as in
            ' FB_Init.
            If m_IN(Eingang).Anzahl > 7 Then
                Schicht = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
                If Schicht > 3 Then Schicht = 3
            Else
                Schicht = 0
            End If

            ' Test auf Datumswechsel
            If Schichtwechsel = False Then
                If Tag_Speicher <> Day(Now) Then
                    Schicht = -1
                    Tag_Speicher = Day(Now)
                End If
            End If

            ' Start Schichtwechsel
            If Schichtspeicher <> Schicht Then
                ' Only a real shift number, not the -1 date marker, sets Schichtwechsel.
                If Schicht >= 0 Then Schichtwechsel = True
                If Schicht < 0 Then Schicht = 0
                If Schicht > 3 Then Schicht = 3
                Top10_Update(Schichtspeicher)

                '=> Hier OEE für alte Schicht berechnen und abspeichern. Benötigte Eingänge: ToOpTime(Schichtspeicher), iProdZaehler(Schichtspeicher), TheorOut(Schichtspeicher), ActualOut(Schichtspeicher), GoodOut(Schichtspeicher)
                OEE_Eing_lesen()
                If ToOpTime(Schichtspeicher) > 0 Then
                    ' Here the configured operating time is the first figure and production
                    ' minutes the second, so A becomes production minutes over operating time.
                    OEE_Berechnung(Schichtspeicher, ToOpTime(Schichtspeicher), CShort(iProdZaehler(Schichtspeicher) / 60), TheorOut(Schichtspeicher), ActualOut(Schichtspeicher), GoodOut(Schichtspeicher))
                End If

                '=> Hier OEE für neue Schicht berechnen 
                If ToOpTime(Schicht) > 0 Then
                    OEE_Berechnung(Schicht, ToOpTime(Schicht), CShort(iProdZaehler(Schicht) / 60), TheorOut(Schicht), ActualOut(Schicht), GoodOut(Schicht))
                End If

                ' The current array is copied to output slot 2 only when both arrays hold exactly
                ' 150 words.
                If VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) = 150 And VDF.Array_Length(m_Out(2).GR, m_Out(2).PV) = 150 Then
                    VDF.Array_Copy(m_Out(1).GR, m_Out(1).PV, m_Out(2).GR, m_Out(2).PV, 0, 0, 0)
                End If
                ' Within each step the old value is copied before the new row is cleared. So when
                ' Schicht equals Schichtspeicher, as after a date change in shift 0, the old
                ' counts still reach row 4.
                For inx = 0 To 65
                    iStillstZaehler(4, inx) = iStillstZaehler(Schichtspeicher, inx)
                    iStillstZaehler(Schicht, inx) = 0
                    Ausgang = 1
                    If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, inx * 2, 0)
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, inx * 2 + 1, 0)
                    End If    'Stillstandsgründe eintragen
                Next
                SchiBegTag(4) = SchiBegTag(Schichtspeicher)
                SchiBegMonat(4) = SchiBegMonat(Schichtspeicher)
                SchiBegStunde(4) = SchiBegStunde(Schichtspeicher)
                SchiBegMinute(4) = SchiBegMinute(Schichtspeicher)
                ' Row 4 keeps seconds like the shift rows; Top10_Update gives them as minutes.
                iProdZaehler(4) = iProdZaehler(Schichtspeicher)
                iStillStGesSum(4) = iStillStGesSum(Schichtspeicher)
                ' Writes the archived row to output slot 12.
                Top10_Update(4)

                If ToOpTime(Schichtspeicher) > 0 Then
                    OEE_Berechnung(4, ToOpTime(Schichtspeicher), CShort(iProdZaehler(Schichtspeicher) / 60), TheorOut(Schichtspeicher), ActualOut(Schichtspeicher), GoodOut(Schichtspeicher))
                End If

                ' Stop and production totals of the new shift start from zero, together with words
                ' 130 to 135.
                iProdZaehler(Schicht) = 0
                iStillStGesSum(Schicht) = 0
                Ausgang = 1
                If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 135 Then
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 130, 0)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 131, 0)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 132, 0)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 133, 0)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 134, 0)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 135, 0)
                End If
                ChangeInStatus = True
                Schichtspeicher = Schicht
                Ausgang = 3
                ' Output slot 3 receives the new shift number as an 8-bit value.
                If m_Out(Ausgang).Anzahl > 7 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 8, Schichtspeicher, 0)        'Schichtstatusänderung
                ' The new shift's start is taken from the present moment and saved to words 139 to
                ' 144, the same layout FB_Init checks on restart.
                SchichtBegSek = Microsoft.VisualBasic.DateAndTime.Timer
                Dim jetzt As Date = Now
                SchiBegTag(Schicht) = Day(jetzt)
                SchiBegMonat(Schicht) = Month(jetzt)
                SchiBegStunde(Schicht) = Hour(jetzt)
                SchiBegMinute(Schicht) = Minute(jetzt)
                SchiBegSek(Schicht) = Second(jetzt)
                Ausgang = 1
                If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 139, Schicht)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 140, SchiBegTag(Schicht))
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 141, SchiBegMonat(Schicht))
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 142, SchiBegStunde(Schicht))
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 143, SchiBegMinute(Schicht))
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 144, SchiBegSek(Schicht))
                End If
            End If
            '*******************************************************
            ' Check Seckunden Change
            AktSeku = Second(Now)                                       'Sekundenwechsel ?
            If AktSeku <> Seku_Speicher Then
                Ausgang = 1
                If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 148 Then
                    ' Elapsed shift seconds go to words 146/147 when the array has more than 148
                    ' words; a start at 23415 and Timer at 100 after midnight give 100 - 23415 +
                    ' 86400 = 63085.
                    Wert = Microsoft.VisualBasic.DateAndTime.Timer - SchichtBegSek
                    If Wert < 0 Then Wert += 86400
                    Int32ToInt16(Wert, hWort, lWort)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 146, hWort)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 147, lWort)
                End If
                ' Seconds since the last tick, wrapping at the minute: last 58 and now 1 give 60 -
                ' 58 + 1 = 3.
                If Seku_Speicher > AktSeku Then DifSek = 60 - Seku_Speicher + AktSeku Else DifSek = AktSeku - Seku_Speicher 'Arbeitszeit und Stillstandsgründe hochzählen

                Dim tt As Object = Microsoft.VisualBasic.DateAndTime.Timer

                ' Stop seconds go to the column of Stillstandsgrund, which is column 0 while no
                ' reason is confirmed; any counter that drops below 0 or exceeds 2147483000
                ' restarts at 0.
                If ProdStatus = False Then
                    iStillStSumme += DifSek
                    If iStillStSumme < 0 Then iStillStSumme = 0
                    If iStillStSumme > 2147483000 Then iStillStSumme = 0
                    iStillStGesSum(Schicht) += DifSek
                    If iStillStGesSum(Schicht) < 0 Then iStillStGesSum(Schicht) = 0
                    If iStillStGesSum(Schicht) > 2147483000 Then iStillStGesSum(Schicht) = 0
                    iStillstZaehler(Schicht, Stillstandsgrund) += DifSek
                    If iStillstZaehler(Schicht, Stillstandsgrund) < 0 Then iStillstZaehler(Schicht, Stillstandsgrund) = 0
                    If iStillstZaehler(Schicht, Stillstandsgrund) > 2147483000 Then iStillstZaehler(Schicht, Stillstandsgrund) = 0
                    Ausgang = 1
                    If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 143 Then
                        Wert = iStillstZaehler(Schicht, Stillstandsgrund)
                        Int32ToInt16(Wert, hWort, lWort)
                        ' Reason r occupies words 2r and 2r+1, so reason 65 lands on words
                        ' 130/131.
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Stillstandsgrund * 2, hWort)                                                         'Stillstandsgründe einzeln
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, (Stillstandsgrund * 2) + 1, lWort)                                                     'Stillstandsgründe einzeln
                        Wert = iStillStGesSum(Schicht)
                        Int32ToInt16(Wert, hWort, lWort)
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 132, hWort)                                     'Stillstandsgründe Summe für Min-Berechnung
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 133, lWort)                                 'Stillstandsgründe Summe für Min-Berechnung
                    End If
                Else
                    iProdSumme += DifSek
                    If iProdSumme < 0 Then iProdSumme = 0
                    If iProdSumme > 2147483000 Then iProdSumme = 0
                    ' Production seconds grow only for the current shift row and are written to
                    ' words 134/135 when the array has more than 135 words.
                    iProdZaehler(Schicht) += DifSek
                    If iProdZaehler(Schicht) < 0 Then iProdZaehler(Schicht) = 0                                                                                                                         'Wenn Produktion kann nicht wieder auf 0
                    If iProdZaehler(Schicht) > 2147483000 Then iProdZaehler(Schicht) = 0                                                                                                                'Wenn Produktion kann nicht wieder auf 0
                    Ausgang = 1
                    If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 135 Then
                        Wert = iProdZaehler(Schicht)             'Produktionszeit für Min-Berechnung
                        Int32ToInt16(Wert, hWort, lWort)
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 134, hWort)                                                               'Produktionszeit für Min-Berechnung
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 135, lWort)                                                               'Produktionszeit für Min-Berechnung
                    End If
                End If

                ' Taken from AktSeku, the second this tick counted up to.
                Seku_Speicher = AktSeku
                ' Output slot 6 is written only with 1 in this class; the flag is cleared so that
                ' one change causes one write.
                If ChangeInStatus = True Then
                    Ausgang = 6
                    If m_Out(Ausgang).Anzahl = 1 Then VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1, 0)     'Statusänderung
                    ChangeInStatus = False
                End If
            End If
            '*******************************************************
            ' Check Minuten Change
            If Minu_Speicher <> Minute(Now) Then
                ' Refreshes the current shift's summary once per new minute.
                Top10_Update(Schicht)
                Dim BLoadingTime As Int16
                ' Minutes since shift start, rounded into Int16: 7230 seconds give 120.5, which
                ' rounds to 120; after midnight 1440 is added.
                BLoadingTime = (Microsoft.VisualBasic.DateAndTime.Timer - SchichtBegSek) / 60
                If BLoadingTime < 0 Then BLoadingTime += 1440
                ' At 0 minutes no OEE is written.
                If BLoadingTime > 0 Then
                    OEE_Eing_lesen()
                    Dim BActualOut As Integer
                    Dim BGoodOut As Integer
                    Dim BTheorOut As Integer

                    Dim BProdzeit As Int16
                    '=> Hier OEE berechnen:
                    BProdzeit = iProdZaehler(Schicht) / 60       'muss Int16 sein weil dies der Übergabeparameter ist
                    Dim bDbl As Double = 0
                    ' Theoretical output is prorated to the elapsed minutes: 4800 over a
                    ' 480-minute operating time is 10 per minute, so after 120 minutes BTheorOut
                    ' is 1200. Actual output is then capped at 1200 and good output at actual.
                    If ToOpTime(Schicht) > 0 Then bDbl = TheorOut(Schicht) / ToOpTime(Schicht)
                    BTheorOut = bDbl * BLoadingTime
                    BActualOut = ActualOut(Schicht)
                    BGoodOut = GoodOut(Schicht)
                    'Sicherheitscheck
                    If BActualOut > BTheorOut Then BActualOut = BTheorOut
                    If BGoodOut > BActualOut Then BGoodOut = BActualOut
                    ' Here elapsed minutes are the first figure and production minutes the second,
                    ' so A is production minutes over elapsed minutes.
                    OEE_Berechnung(Schicht, BLoadingTime, BProdzeit, BTheorOut, BActualOut, BGoodOut)
                End If
                Minu_Speicher = Minute(Now)
            End If
            '*******************************************************

            Ausgang = 13
            ' The error code of the last OEE_Eing_lesen call goes out on every call when slot 13
            ' is at least 16 bits wide.
            If m_Out(Ausgang).Anzahl > 15 Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, InputError, 0)
        Catch ex As Exception
            p_ErrorString = ex.ToString()
        End Try
    End Function


    ''' <summary>
    ''' Writes one row's summary into output slot 8+TSchicht, for rows 0 to 4. It holds minutes
    ''' produced, stopped and unaccounted, the start stamp, the shift number, and ten reason/minute
    ''' pairs taken from the sorted reason counters.
    ''' </summary>
    Private Sub Top10_Update(ByVal TSchicht As Int16)
        Dim jAx As Integer
        Dim Hwerte As Object
        Dim Rest As Integer
        Dim Pos_Entry As P_Entry
        Dim Pos_Entry2 As P_Entry

        If TSchicht > 4 Or TSchicht < 0 Then Exit Sub


        Ausgang = 8 + TSchicht
        If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) > 45 Then
            ' Division by 60 uses CShort rounding: 90 seconds give 1.5, written as 2, and 30
            ' seconds give 0.5, written as 0.
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 30, CShort(iProdZaehler(TSchicht) / 60))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 32, CShort(iStillStGesSum(TSchicht) / 60))
            Hwerte = CShort((Microsoft.VisualBasic.DateAndTime.Timer - SchichtBegSek) / 60)     'Minuten berechnen
            Dim Sek As Integer = Microsoft.VisualBasic.DateAndTime.Timer - SchichtBegSek
            If Sek < 0 Then Sek += 86400
            ' Time since shift start not covered by production or stop seconds is written only
            ' when the gap exceeds 31 seconds. E.g. 3700 seconds elapsed with 3000 produced and
            ' 600 stopped leave 100, written as 2 (1.67 rounded).
            If Sek > (iProdZaehler(TSchicht) + iStillStGesSum(TSchicht) + 31) Then
                Rest = CShort((Sek - (iProdZaehler(TSchicht) + iStillStGesSum(TSchicht))) / 60)
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 34, Rest)
            Else
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 34, 0)
            End If
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 40, SchiBegTag(TSchicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 41, SchiBegMonat(TSchicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 42, SchiBegStunde(TSchicht))
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 43, SchiBegMinute(TSchicht))
            ' Row 4 carries the number of the shift it archives, which is still Schichtspeicher
            ' when the shift change block calls this.
            If TSchicht < 4 Then
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 45, TSchicht)
            Else
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 45, Schichtspeicher)
            End If

            'Sortierung
            For inx = 1 To 65
                'Ergebnis als Minuten speichern, nur Gründe > 0 Minuten berücksichtigen !
                If CShort(iStillstZaehler(TSchicht, inx) / 60) < 1 Then 'Minutenbereich < 1
                    Pos_Entry.Nummer = 0
                Else
                    Pos_Entry.Nummer = inx
                End If
                Pos_Entry.StZeit = iStillstZaehler(TSchicht, inx) / 60
                Sort_Array.Add(Pos_Entry)
            Next
            Dim StZeit_sort As New StZeit_Sortierer
            ' The order comes from StZeit_Sortierer; positions 64 down to 55 are the last ten
            ' entries of the sorted list, written last first as number/time pairs in words 0 to
            ' 19.
            Sort_Array.Sort(StZeit_sort)
            jAx = 0
            For inx = 64 To 55 Step -1
                Pos_Entry2 = Sort_Array.Item(inx)
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, jAx * 2, Pos_Entry2.Nummer)
                VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, (jAx * 2) + 1, Pos_Entry2.StZeit)
                jAx += 1
            Next
            Sort_Array.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reads operating time and theoretical, actual and good output into the row of Schicht and
    ''' sets InputError. Each value takes a non-empty constant first, then a 32-bit read when more
    ''' than 31 bits are configured, then a 16-bit read when more than 15 are; operating time has
    ''' only the 16-bit path.
    ''' </summary>
    Private Sub OEE_Eing_lesen()
        Dim Eingang As Int16

        ' InputError restarts at 0 on each call; a later check overwrites an earlier code, so 3
        ' followed by 5 leaves 5.
        InputError = 0
        ToOpTime(Schicht) = 0
        Eingang = 7
        If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
            ToOpTime(Schicht) = m_IN(Eingang).Konstante 'Read the constant value
        ElseIf m_IN(Eingang).Anzahl > 15 Then
            ToOpTime(Schicht) = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
        End If
        ' Without operating time nothing else is read and error 1 is set; the output values in
        ' this row keep what an earlier call stored.
        If ToOpTime(Schicht) > 0 Then
            'lese Theoretischen Output in Ausbringungseinheiten
            Eingang = 8
            TheorOut(Schicht) = 0
            If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                TheorOut(Schicht) = m_IN(Eingang).Konstante 'Read the constant value
            ElseIf m_IN(Eingang).Anzahl > 31 Then
                TheorOut(Schicht) = VDF.ReadDint(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                TheorOut(Schicht) = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            End If
            If TheorOut(Schicht) < 0 Then TheorOut(Schicht) = 0
            'Lese Input Actual Output
            Eingang = 9
            ' Actual output defaults to theoretical output when no source is configured, and good
            ' output likewise defaults to actual output.
            ActualOut(Schicht) = TheorOut(Schicht)
            If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                ActualOut(Schicht) = m_IN(Eingang).Konstante 'Read the constant value
            ElseIf m_IN(Eingang).Anzahl > 31 Then
                ActualOut(Schicht) = VDF.ReadDint(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                ActualOut(Schicht) = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            End If
            If ActualOut(Schicht) < 0 Then ActualOut(Schicht) = 0
            'Plausibi Check
            If TheorOut(Schicht) <= 0 Then
                If ActualOut(Schicht) > 0 Then TheorOut(Schicht) = ActualOut(Schicht)
                InputError = 3                           'Error 3 => Theor. output <= 0
            ElseIf ActualOut(Schicht) > TheorOut(Schicht) Then
                ActualOut(Schicht) = TheorOut(Schicht)
                InputError = 4                           'Actual output > theor.output
            End If
            'lese Input Good Output
            Eingang = 10
            GoodOut(Schicht) = ActualOut(Schicht)
            If Not m_IN(Eingang).Konstante Is Nothing AndAlso m_IN(Eingang).Konstante.Length > 0 Then
                GoodOut(Schicht) = m_IN(Eingang).Konstante 'Read the constant value
            ElseIf m_IN(Eingang).Anzahl > 31 Then
                GoodOut(Schicht) = VDF.ReadDint(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                GoodOut(Schicht) = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV) 'Read the value from memory
            End If
            'Plausibi Check
            If GoodOut(Schicht) > ActualOut(Schicht) Then
                GoodOut(Schicht) = ActualOut(Schicht)
                InputError = 5                           'Good output > actual output
            End If
        Else
            InputError = 1  'Error 1 => Total OT in shift <= 0
        End If
    End Sub

    ''' <summary>
    ''' Writes the figures and ratios for a row into output slot 8+BSchicht when it has more than 69
    ''' words. A is the second figure over the first, P actual over theoretical, Q good over actual,
    ''' each scaled by 10000. OEE is A*P*Q, and the remaining loss 1-OEE is split across A, P and Q
    ''' in proportion to their own losses.
    ''' </summary>
    Private Sub OEE_Berechnung(ByVal BSchicht As Int16, ByVal BToOpTime As Integer, ByVal BLoadingTime As Integer, ByVal BTheorOut As Integer, ByVal BActualOut As Integer, ByVal BGoodOut As Integer)
        Dim AusgIdx As Int16
        Dim A As Double
        Dim P As Double
        Dim Q As Double
        Dim temp, NV As Double
        Dim OhneFaktorAP As Boolean = False
        Dim Full As Int16
        Dim FullLow As Int16
        Dim FullTemp As Integer

        If BSchicht > 4 Or BSchicht < 0 Then Exit Sub
        AusgIdx = 8 + BSchicht
        If VDF.Array_Length(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV) > 69 Then
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 50, 0)  'gruene Stelle, werden jetzt über die Race Order berechnet !!!
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 51, BToOpTime)
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 52, BLoadingTime)
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 53, 0)                            'gruene Stelle, werden jetzt über die Race Order berechnet !!!
            ' Each output count is split into two words, with the lower half at the lower index.
            FullTemp = BTheorOut
            Int32ToInt16(FullTemp, Full, FullLow)
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 54, Full)            'Theor. Ausbringung
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 55, FullLow)
            FullTemp = BActualOut
            Int32ToInt16(FullTemp, Full, FullLow)
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 56, Full)           'Ausbringung
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 57, FullLow)
            FullTemp = BGoodOut
            Int32ToInt16(FullTemp, Full, FullLow)
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 58, Full)                    'GoodOut
            VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 59, FullLow)

            ' A zero divisor leaves that ratio's word unwritten and uses 0 in the product, which
            ' makes OEE 0.
            If BToOpTime > 0 Then
                A = BLoadingTime / BToOpTime
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 67, CShort(A * 10000))
            Else
                A = 0
            End If
            If BTheorOut > 0 Then
                P = BActualOut / BTheorOut
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 68, CShort(P * 10000))
            Else
                P = 0
            End If
            If BActualOut > 0 Then
                Q = BGoodOut / BActualOut
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 69, CShort(Q * 10000))
            Else
                Q = 0
            End If
            If OhneFaktorAP = False Then
                ' E.g. A 0.9, P 0.8 and Q 0.95 give OEE 0.684, written as 6840. The losses 0.1,
                ' 0.2 and 0.05 sum to 0.35, so the remaining 0.316 is split as 903, 1806 and 451,
                ' which add up to 3160.
                temp = A * P * Q
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 60, CShort(temp * 10000))   'OEE
                NV = 1 - temp
                temp = (1 - A) + (1 - P) + (1 - Q)
                ' With all three ratios at 1 the loss sum is 0, temp stays 0 and all three shares
                ' become 0.
                If temp <> 0 Then temp = 1 / temp
                A = (NV * (1 - A)) * temp
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 61, CShort(A * 10000))
                P = (NV * (1 - P)) * temp
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 62, CShort(P * 10000))
                Q = (NV * (1 - Q)) * temp
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 63, CShort(Q * 10000))
            Else
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 60, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 61, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 62, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 63, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 67, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 68, 0)
                VDF.WriteArrayItem(m_Out(AusgIdx).GR, m_Out(AusgIdx).PV, 69, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits a 32-bit value into the word from its first two bytes and the word from its last two,
    ''' in BitConverter's byte order, which on a little-endian host is low word then high word. E.g.
    ''' 70000 gives 4464 and 1; callers store the first result at the lower array index.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim ar(3) As Byte
            ar = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(ar, 0)
            w2 = BitConverter.ToInt16(ar, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reverses Int32ToInt16: the first word fills bytes 0-1 and the second bytes 2-3, so 4464 and
    ''' 1 give back 70000; the result is also written into s.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        Dim ar1 As Byte() = BitConverter.GetBytes(w1)
        Dim ar2 As Byte() = BitConverter.GetBytes(w2)
        Dim ar(3) As Byte
        ar1.CopyTo(ar, 0)                'copy low word to destination
        ar2.CopyTo(ar, 2)                'copy high word to destination
        s = BitConverter.ToInt32(ar, 0)  'convert the two WORDs to an INT32
        Int16ToInt32 = s
    End Function

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function



    ' Die Properties von Vendor bis FB_CRC ist immer konstant für jeden Funktionsbaustein und darf nicht geändert werden.
    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Hans Beispiel"
        End Get
    End Property

    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Muster GmbH, www.muster.example"
        End Get
    End Property

    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.08.23"
        End Get
    End Property

    ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and rounds it into an Integer: "AB" gives 65
    ''' + 66 = 131, root 11.45, returned as "11"; empty input returns an empty string.
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim s As Integer = 0
        Dim i As Integer

        For i = 0 To t.Length - 1
            s = s + Asc(t.Substring(i, 1))
        Next i
        s = Math.Sqrt(s)
        Return s.ToString
    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_type
        Get
            ' Indices follow IN_Parameter_Description; any index outside 0 to 9 reports BIT.
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BYTE"
                Case 2
                    Return "DINT"
                Case 3
                    Return "BIT"
                Case 4 To 6
                    Return "INT"
                Case 7 To 9
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Indices 0, 2 and 3 report 2 and every other index reports 0.
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 2
                Case 3
                    Return 2
                Case 4 To 6
                    Return 0
                Case 7 To 9
                    Return 0 'Optional
                Case 10
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 returns the category text, looked up in Categories at the ordinal of
                ' management_ratios.
                Case -1
                    Return Categories(CategorieType.management_ratios)
                Case 0
                    Return "Prod. status"
                Case 1
                    Return "Shift no."
                Case 2
                    Return "Down reason no."
                Case 3
                    Return "Set reason no."
                Case 4
                    Return "Reason pic. no."
                Case 5
                    Return "Short down time"
                Case 6
                    Return "Total Op. time"
                Case 7
                    Return "Theor. output"
                Case 8
                    Return "Acutal output"
                Case 9
                    Return "Good output"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_type
        Get
            ' Indices follow Out_Parameter_Description; index 12 is the single INT output that
            ' FB_Execute writes with InputError.
            Select Case Index
                Case 0
                    Return "Array of INT"
                Case 1
                    Return "Array of INT"
                Case 2
                    Return "BYTE"
                Case 3
                    Return "BIT"
                Case 4
                    Return "BYTE"
                Case 5
                    Return "BIT"
                Case 6
                    Return "BIT"
                Case 7 To 11
                    Return "Array of INT"
                Case 12
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Act.S.Timer"
                Case 1
                    Return "Last.S.Timer"
                Case 2
                    Return "Act. shift no."
                Case 3
                    Return "Waiting for reason"
                Case 4
                    Return "Acutal reason"
                Case 5
                    Return "Change IN state"
                Case 6
                    Return "Production state"
                Case 7
                    Return "Shift 0 data"
                Case 8
                    Return "Shift 1 data"
                Case 9
                    Return "Shift 2 data"
                Case 10
                    Return "Shift 3 data"
                Case 11
                    Return "Last shift data"
                Case 12
                    Return "Error No."
                Case Else
                    Return " "
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            ' Only index 7 reports 2; every other index reports 0.
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6
                    Return 0
                Case 7
                    Return 2
                Case 8
                    Return 0
                Case 9, 10, 11, 12   'Wenn Timer-Zeigvar verwendet werden sollen, Anwender anpassen
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum


    Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' The value 3 equals FB_Sekuendlich in the Conditions list.
            Return 3
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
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
                Case 0
                    Return "Produktionszeiten und OEE"
                Case 1
                    Return "production times and OEE"
                Case Else
                    Return "production times and OEE"
            End Select
        End Get
    End Property

    Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property


    Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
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

    ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property


    ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    Public Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept in the same order as CategorieType, so adding a category means changing both together.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

End Class
