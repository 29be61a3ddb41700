' Computes the times of sunrise and sunset for a location and date as minutes after midnight, and
' publishes them with several status bits through the IFB function-block interface. The host sets
' VDF and then calls FB_Init, which copies the input and output descriptors into m_IN and m_Out
' and runs FB_Execute once. FB_Execute takes each of the seven inputs either from a constant or
' from a VDF link, calls PA_sonnen_zeiten, and writes the seven outputs through VDF.
' PA_sonnen_zeiten builds on JulianischesDatum and BerechneZeitgleichung, and shares state with
' them through class fields: DK, LG, BG and Toff. The descriptor properties report each input's
' and output's type, description and flags to the host, in the same order FB_Execute uses.
Imports FB_Interfaces.Lannetec
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    ''' <summary>
    ''' Only the FB_ErrorText setter changes this text; the sun computation never writes it.
    ''' </summary>
    Private p_ErrorString As String = ""


    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return (p_ErrorString)
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property


    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB


    Private m_Timeout As Int32 = 1000
    Private m_Modus As Int32 = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean

    Private m_LanguageID As Int32
    Private m_Condition As Int32
    Private m_FB_RunningTime As Long

    Private m_FB_NR As Int32
    ''' <summary>
    ''' An upper bound of 255 gives 256 slots. FB_Init copies the host arrays element by element
    ''' from index 0, so it requires host arrays of at most 256 entries.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Sun time"
    ''' <summary>
    ''' Seven inputs and seven outputs, matching the descriptor properties and the k = 1 to 7 reads
    ''' and writes in FB_Execute.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 7
    Private m_Out_Parameter_Length As Integer = 7

    ''' <summary>
    ''' 1 when the current culture uses a point as decimal separator, 0 for a comma. It is set in
    ''' FB_Init and read by DezFormat, so until FB_Init runs DezFormat converts to commas.
    ''' </summary>
    Dim DezTrenZ As Int16 = 0
    Dim m_Counter As Int32
    Dim PlFlanke As Boolean
    Dim MiFlanke As Boolean
    Dim MaxWert As Int32
    Dim MinWert As Int32
    Dim iEing As Int32
    ''' <summary>
    ''' Indexed by CategorieType values, so this array and the enum must keep the same order. For
    ''' example, math_functions = 3 selects "math_functions".
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", _
                                      "math_functions", "converter", "impulse_signal_gen", _
                                     "management_ratios", "timer", "control", "handling_input_ass"}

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

    Public Property FB_Paused() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Int32)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            FB_Threaded = 0
        End Get
    End Property

    ''' <summary>
    ''' Takes copies of the host's parameter descriptors and then runs FB_Execute straight away, so
    ''' the outputs are valid right after initialisation. Bedingung is not used here.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim ret As Int32
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        Dim y As Integer
        For y = 0 To Out_P.Length - 1
            m_Out(y) = Out_P(y)
        Next

        Dim b As Double = 3.14

        'ist Dezimaltrennzeichen ein Komma oder ein Punkt ?
        If "3.14" = b Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If

        ' The return value is not used further; FB_Execute returns 0.
        ret = FB_Execute()
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ' Funktionsbaustein Sonne auf,-untergang
    Dim VB_Breitengrad As Double = 50.4361866
    Dim VB_Laengengrad As Double = 7.4664546
    Dim VB_Datum As Date                    'Datum
    ''' <summary>
    ''' Minutes since midnight; for example, 405 stands for 06:45. Output 6 and output 7 compare
    ''' against this value and the sunset field below.
    ''' </summary>
    Dim x_Sonnenaufgang As Int32            'Berechneter Sonnenaufgang als Minutenzähler
    Dim x_Sonnenuntergang As Int32          'Berechneter Sonnenuntergang als Minutenzähler
    ''' <summary>
    ''' Like STA, this value keeps its last setting between FB_Execute calls whenever its input has
    ''' neither a constant nor a wide enough link.
    ''' </summary>
    Dim x_TzD As Single = 0               'Zeitzonendifferenz zu UTC in Stunden
    Dim STA As Int32                     'Sommerzeitschaltung (1 = Ein, 0 = Aus)
    Dim strMessageboxtext As String = ""
    Dim m_MainForm As Object
    ''' <summary>
    ''' Written by PA_sonnen_zeiten on every call and read afterwards by FB_Execute for output 5.
    ''' The calculation must therefore run before the outputs are written.
    ''' </summary>
    Dim Toff As Int32                       'Sommerzeitverschiebung in Stunden

    '// Konstanten:
    Const Pi As Double = 3.141592653589793
    Const Pi2 As Double = 6.283185307179586
    ''' <summary>
    ''' Degrees-to-radians factor, Pi / 180.
    ''' </summary>
    Const RAD As Double = 0.017453292519943295

    '                                // Deklination (wird bei der Berechnung festgelegt)
    Dim DK As Double


    ''' <summary>
    ''' Converts the date to Julian centuries since J2000 and gets the equation of time and the
    ''' declination from BerechneZeitgleichung. It then derives the half-day length from the
    ''' hour-angle formula, shifts rise and set from the zero meridian to the local longitude, time
    ''' zone and summer-time offset, and returns both as whole minutes after midnight. TzD is only
    ''' read, although it is passed ByRef.
    ''' </summary>
    Public Sub PA_sonnen_zeiten(ByVal laengengrad As Double, ByVal breitengrad As Double, _
                                ByVal datum As Date, ByRef ret_sonnenaufgang As Int32, ByRef ret_sonnenuntergang As Int32, ByRef TzD As Single)
        ' LG and BG are class fields rather than locals. BG is turned into radians below, while LG
        ' stays in degrees for the 15 degrees-per-hour shift.
        LG = laengengrad                    '// Längengrad
        BG = breitengrad                    '// Breitengrad

        Dim Sa As Double, mja As Integer, sta1 As Double, Sz As Double, mjz As Integer, stz1 As Double            ' Sonnenauf,-untergangszeit
        Dim t0 As Double, dk2 As Double, Zgl As Double, ab As Double, L As Double, S As Double, Z As Double, i As Double   ' Berechnungsfelder
        Dim Jahr As Double, Monat As Double, Tag As Double, Fehler As Integer    ' Datum der Sonnenauf,-untergangszeit
        Dim Pro As Double, sta2 As Double, stz2 As Double, mja2 As Integer, mjz2 As Integer
        Dim AT As Double, BT As Double, CT As Double, DT As Double          ' Sonnenauf,-untergangszeit
        ' Julian date of the J2000 epoch, used below to get t0 in Julian centuries.
        Dim j2000 As Double = 2451545.0#                    '// Standard JD für 1.1.2000 mittags
        Dim jd As Double                                    '// heutiges JD



        ' Parameter
        Dim AC As Integer = datum.Year
        Dim MC As Integer = datum.Month
        Dim TC As Integer = datum.Day
        ' JulianischesDatum changes its ByRef arguments for January and February, but here they
        ' are the local copies AC, MC and TC, so datum is unaffected.
        jd = JulianischesDatum(AC, MC, TC)       '// Standard JD ermitteln

        ' Sommerzeitverschiebung
        If STA = 1 Then
            ' Sommerzeit erlaubt wenn Schalter gesetzt
            'Sommerzeitbeginn
            mja = datum.DayOfYear
            mjz = datum.DayOfYear
            Jahr = datum.Year
            ' DateSerial with day 0 gives the last day of the previous month, i.e. 31 March.
            ' Subtracting its DayOfWeek (Sunday = 0) gives the day of year of the last Sunday in
            ' March. For example, day 90 falling on a Wednesday (3) gives 87.
            AT = DateSerial(Jahr, 4, 0).DayOfYear
            BT = DateSerial(Jahr, 4, 0).DayOfWeek
            mja2 = CInt(AT - BT)
            ' Sommerzeitende
            CT = DateSerial(Jahr, 11, 0).DayOfYear
            DT = DateSerial(Jahr, 11, 0).DayOfWeek
            mjz2 = CInt(CT - DT)
            ' Sommerzeit wenn im MEZ-Zeitraum
            If mja > mja2 And mjz < mjz2 Then
                Toff = +1
            Else
                Toff = 0
            End If
        Else
            ' Sommerzeit nicht erlaubt, immer nur Winterzeit
            Toff = 0            ' Ohne Sommerzeit

        End If

        'Berechnung Sonnenauf,-untergang

        t0 = (jd - j2000) / 36525                              '//Julianisches Datum bestimmen
        ' Altitude of the sun's centre at rise and set: -50 arcminutes, in radians.
        L = -50 / 60 * RAD
        BG *= RAD
        LG = LG
        Z = TzD
        ' Must run before the half-day formula, because BerechneZeitgleichung also sets the field
        ' DK (the declination) that the formula reads as dk.
        Zgl = BerechneZeitgleichung(t0)                   '// Zeitgleichung
        Pro = Zgl * 60
        ' Half the length of the day in hours: the hour angle from Acos in radians, times 12 / Pi.
        ' When the sun stays above or below the horizon all day, the Acos argument leaves -1..1,
        ' so it is limited to that range, giving a half day of 0 or 12 hours.
        Sa = 12 * Math.Acos(Math.Max(-1.0, Math.Min(1.0, (Math.Sin(L) - Math.Sin(BG) * Math.Sin(dk)) / (Math.Cos(BG) * Math.Cos(dk))))) / Pi
        ' Rise and set in hours on the zero meridian, mirrored around noon and corrected by the
        ' equation of time. For example, Sa = 6 and Zgl = 0.05 give Sz = 5.95 and S = 17.95.
        Sz = 12 - Sa - Zgl
        S = 12 + Sa - Zgl
        ' East longitude is positive and 15 degrees equal one hour. At longitude 7.466, both times
        ' move about 0.498 h earlier.
        i = Sz - LG / 15                             '// i = Uhrzeit der wahren Mittagshöhe
        ab = S - LG / 15
        ' Adds the time-zone and summer-time hours, then folds the result back into 0 to 24 h with
        ' a single step each way.
        sta1 = i + Z + Toff                          '// StaZeit UT + Zeitzone + Sommerzeit
        If sta1 < 0 Then sta1 = sta1 + 24                 '// für Zeitzonen östlich Greenwich
        If sta1 >= 24 Then sta1 = sta1 - 24
        stz1 = ab + Z + Toff                         '// StaZeit UT + Zeitzone + Sommerzeit
        If stz1 < 0 Then stz1 = stz1 + 24                '// für Zeitzonen östlich Greenwich
        If stz1 >= 24 Then stz1 = stz1 - 24
        ' Whole minutes, rounded up only when the remainder exceeds half a minute. For example,
        ' sta1 = 6.758 gives 45.48 minutes, so sta2 = 45.
        sta2 = Int(60 * (sta1 - Int(sta1)))
        If (60 * (sta1 - Int(sta1)) - sta2) > 0.5 Then sta2 = sta2 + 1
        mja = Int(sta1)
        ' Rounding can reach 60 minutes; this carries it into the hour. For example, sta1 = 6.9995
        ' gives 59.97, which rounds to 60, so the result is 0 minutes and hour 7.
        If sta2 >= 60 Then
            sta2 = sta2 - 60 : mja = mja + 1
        End If
        If sta2 < 0 Then
            sta2 = sta2 + 60 : mja = mja - 1
            If mja < 0 Then mja = mja + 24
        End If
        '----------- Sonnenuntergangszeit -------------
        stz2 = Int(60 * (stz1 - Int(stz1)) + 1 / 2)
        mjz = Int(stz1)
        If stz2 >= 60 Then
            stz2 = stz2 - 60 : mjz = mjz + 1
        End If
        If stz2 < 0 Then
            stz2 = stz2 + 60 : mjz = mjz - 1
        End If
        If mjz < 0 Then mjz = mjz + 24

        ' Hours times 60 plus minutes. For example, 6 h 45 min gives 405.
        ret_sonnenaufgang = mja * 60 + sta2
        ret_sonnenuntergang = mjz * 60 + stz2


    End Sub

    ''' <summary>
    ''' Shared with PA_sonnen_zeiten, which sets both on every call.
    ''' </summary>
    Dim LG As Double        'Längengrad
    Dim BG As Double        'Breitengrad

     ' Funktion, die eine Zahl (Winkel oder Stunden) zurückgibt, die im Bereich 0...Pi2 liegt  (0..24 Stunden)
    Private Function InPi(ByRef x As Double) As Double
        Dim Ganzzahl As Integer
        Ganzzahl = (Int(x / Pi2))
        x = x - (Ganzzahl * Pi2)
        If (x < 0) Then
            x = x + Pi2
        End If
        Return x
    End Function

    ' Hilfroutine
    Private Function eps(ByRef T As Double) As Double
        eps = RAD * (23.43929111 + (-46.815 * T - 0.00059 * T * T + 0.001813 * T * T * T) / 3600)
    End Function


    ''' <summary>
    ''' Returns the equation of time in hours: the mean sun's right ascension minus the true sun's.
    ''' As a side effect it stores the sun's declination in DK, which PA_sonnen_zeiten relies on.
    ''' </summary>
    Private Function BerechneZeitgleichung(ByRef T As Double) As Double
        Dim e, M, Epsilon, RA, L0, e_Stunden, RA_Stunden As Double

        ' Right ascension of the mean sun in hours, growing by about 2400 h (whole days of 24 h)
        ' per century. It is reduced to 0 to 24 h further down.
        L0 = 18.71506921 + (2400.0513369 * T) + (2.5862 * 0.00001 - 0.00000000172 * T) * T * T

        '// Mittlere Anomalie auf 24h = Pi (=2*Pi) normieren:
        M = InPi(Pi2 * (0.993133 + (99.997361 * T)))

        '// wahre Anomalie bestimmen:
        e = InPi(Pi2 * (0.7859453 + (M / Pi2) + (6893 * Math.Sin(M) + 72 * Math.Sin(2 * M) + 6191.2 * T) / 1296000))

        ' The anomaly above is the mean anomaly plus its centre correction in arcseconds, with
        ' 1296000 arcseconds in a full circle, giving the sun's ecliptic longitude e.
        Epsilon = eps(T)                                           '// Schiefe der Ekliptik

        '// zum Vergleich: Epsilon= 23.439500 - 0.0130095- 0.00000016*T - 0.000000504*T*T;

        RA = Math.Atan(Math.Tan(e) * Math.Cos(Epsilon))          '// Rektaszension
        If RA < 0 Then RA = RA + Pi                           '// Quadrant korrigieren
        If e > Pi Then RA = RA + Pi                           '//   "      "      "

        ' Converts radians to hours: Pi2 corresponds to 24 h.
        RA = 24 * RA / Pi2                                               '// in Stunden umrechnen

        ' Declination from the ecliptic longitude and the obliquity, stored in the class field for
        ' the half-day formula.
        DK = Math.Asin(Math.Sin(Epsilon) * Math.Sin(e))          '// Deklination

        '// Winkel auf 15 Grad pro Stunde, bzw. Rektaszension in Zeit umrechnen
        RA_Stunden = 24 * InPi(Pi2 * L0 / 24) / Pi2

        ' The difference of the two right ascensions is folded into -12 to +12 h below, so that a
        ' wrap at 24 h does not produce a jump of a whole day.
        BerechneZeitgleichung = RA_Stunden - RA
        '// Zeitgleichung auf -12 bis +12 h normieren:

        If BerechneZeitgleichung < -12 Then BerechneZeitgleichung = BerechneZeitgleichung + 24
        If BerechneZeitgleichung > 12 Then BerechneZeitgleichung = BerechneZeitgleichung - 24

        '// noch umrechnen in Sonnenzeit
        BerechneZeitgleichung = BerechneZeitgleichung * 1.0027379
        Return BerechneZeitgleichung                                       '// Bestimmung der Zeitgleichung für ein gegebenes Julianisches Datum

    End Function

    ''' <summary>
    ''' Standard Julian date at noon. January and February count as months 13 and 14 of the previous
    ''' year, and x adds the Gregorian leap days. For example, 1 January 2000 becomes month 13 of
    ''' 1999, x = 484, and JD = 2451545.0, exactly j2000, so t0 = 0.
    ''' </summary>
    Private Function JulianischesDatum(ByRef Jahr As Integer, ByRef Monat As Integer, ByRef Tag As Integer) As Double
        Dim x As Integer, JD As Double

        If (Monat <= 2) Then
            Monat = Monat + 12
            Jahr = Jahr - 1
        End If

        ' Integer divisions: every fourth year is a leap year, except centuries that are not
        ' divisible by 400.
        x = Jahr \ 400 - Jahr \ 100 + Jahr \ 4

        JD = 2400000.5 + 365.0 * Jahr - 679004 + x + Int(30.6001 * (Monat + 1)) + Tag + 0.5
        Return JD
    End Function

    ''' <summary>
    ''' Puts the decimal separator into the form the current culture expects, so that the implicit
    ''' String-to-Double conversion in FB_Execute reads the number correctly. For example, "50,43"
    ''' becomes "50.43" when DezTrenZ = 1. Strings without a point or comma are returned unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String
        If VB.InStr(1, strEingang, ".") > 0 Or VB.InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If
    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Reads the inputs m_IN(1) to m_IN(7); index 0 is not used. A non-empty constant string always
    ''' takes precedence over a VDF link, and a link is only read when its Anzahl suits the type the
    ''' read needs: REAL, INT, BYTE or BIT, as listed in IN_Parameter_Type. After computing sunrise
    ''' and sunset, it writes m_Out(1) to m_Out(7) the same way.
    ''' </summary>
    Public Function FB_Execute() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Dim k As Int32
        Dim y As Int32
        Dim Breite, Laenge As Double
        Dim Jahr As Integer = 0
        Dim Monat As Integer = 0
        Dim Tag As Integer = 0
        Dim ti As Double
        Const Modus As Int32 = 0

        If FB_Paused <> -1 Then
            '       Eingänge lesen =============================================================
            ' Parameter 1 = Breitengrad von Standort
            k = 1
            If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                Dim inpKonst As Object = m_IN(k).Konstante
                ' The result of DezFormat is a string, which is converted implicitly to Double
                ' under the current culture.
                Breite = DezFormat(CStr(inpKonst))
            ElseIf m_IN(k).Anzahl = 32 Then
                Breite = VDF.ReadReal(m_IN(k).GR, m_IN(k).PV)
            End If
            ' Parameter 2 = Längengrad von Standort
            k = 2
            If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                Dim inpKonst As Object = m_IN(k).Konstante
                Laenge = DezFormat(CStr(inpKonst))
            ElseIf m_IN(k).Anzahl > 31 Then
                Laenge = VDF.ReadReal(m_IN(k).GR, m_IN(k).PV)
            End If
            ' Without a location, the code jumps past all output writes, so the outputs keep their
            ' previous values.
            If Breite = 0 And Laenge = 0 Then
                'Wenn kein Standort angegeben -> raus
                GoTo Verlassen
            End If
            VB_Breitengrad = Breite
            VB_Laengengrad = Laenge
            ' Parameter 3 = Jahr - 4stellig, muss 2001 bis 2999 sein
            k = 3
            If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                ' An implicit conversion of the constant string to Integer.
                Jahr = m_IN(k).Konstante
            ElseIf m_IN(k).Anzahl > 15 Then
                Jahr = VDF.ReadInt(m_IN(k).GR, m_IN(k).PV)
            End If
            ' Month and day are only read for a year from 2001 to 2999. Otherwise they stay 0, and
            ' the date check below falls back to today.
            If Jahr > 2000 And Jahr < 3000 Then
                ' Parameter 4 = Monat - muss 1 bis 12 sein
                k = 4
                If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                    Monat = m_IN(k).Konstante
                ElseIf m_IN(k).Anzahl > 7 Then
                    Monat = VDF.ReadBitB(m_IN(k).GR, m_IN(k).PV, m_IN(k).Offset, 8)
                End If
                ' Parameter 5 = Tag - muss 1 bis 31 sein
                k = 5
                If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                    Tag = m_IN(k).Konstante
                ElseIf m_IN(k).Anzahl > 7 Then
                    Tag = VDF.ReadBitB(m_IN(k).GR, m_IN(k).PV, m_IN(k).Offset, 8)
                End If
            End If

            ' The And chain is evaluated left to right before AndAlso, so DaysInMonth is only
            ' called with a month from 1 to 12 and a year that was accepted above. An impossible
            ' date such as 31 February selects today instead.
            If Tag > 0 And Tag < 32 And Monat > 0 And Monat < 13 AndAlso Tag <= Date.DaysInMonth(Jahr, Monat) Then
                Dim DateString As String = Jahr.ToString & "-" & Monat.ToString & "-" & Tag.ToString
                ' Builds a year-month-day string such as "2030-4-5" for Date.Parse.
                VB_Datum = Date.Parse(DateString)
            Else
                VB_Datum = Now
            End If


            'Parameter 6 = TzD = Timezone Difference  Date time
            ' UTC-Greenwich Europa = +1 Stunde
            k = 6
            ' Time-zone difference in hours, added to UT in PA_sonnen_zeiten.
            If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                x_TzD = CSng(m_IN(k).Konstante)
            ElseIf m_IN(k).Anzahl > 31 Then
                x_TzD = VDF.ReadReal(m_IN(k).GR, m_IN(k).PV)
            End If

            ' Parameter 7 = Sommerzeitschaltung (jährlich anzupassen U =1  A = 0)
            k = 7
            If m_IN(k).Konstante IsNot Nothing AndAlso m_IN(k).Konstante.Length > 0 Then
                ' Only a constant is clamped to 0 or 1. A linked bit is read with a width of 1 and
                ' is used as read.
                STA = Int(m_IN(k).Konstante)
                If STA < 0 Then
                    STA = 0
                End If
                If STA > 1 Then
                    STA = 1
                End If
            ElseIf m_IN(k).Anzahl > 0 Then
                STA = VDF.ReadBitB(m_IN(k).GR, m_IN(k).PV, m_IN(k).Offset, 1)
            End If

            'Uhrzeit berechnen
            '-----------------------------------
            PA_sonnen_zeiten(VB_Laengengrad, VB_Breitengrad, VB_Datum, x_Sonnenaufgang, x_Sonnenuntergang, x_TzD)
            ' mit dem schon vorhandenen Datum die nötigen UhrZeiten berechnen
            '-----------------------------------

            ' Ausgänge schreiben ================================================================
            k = 1   ' Ausgang 1 = Sonnenaufgang
            ' The calculation has already run here, so x_Sonnenaufgang, x_Sonnenuntergang and Toff
            ' hold this call's results. The INT outputs are written only for links with an Anzahl
            ' above 15.
            If m_Out(k).Anzahl > 15 Then
                VDF.WriteInt(m_Out(k).GR, m_Out(k).PV, x_Sonnenaufgang, Modus)
            End If
            k = 2   ' Ausgang 2 = Sonnenuntergang
            If m_Out(k).Anzahl > 15 Then
                VDF.WriteInt(m_Out(k).GR, m_Out(k).PV, x_Sonnenuntergang, Modus)
            End If
            k = 3
            ' Outputs 3 and 4 carry constant values, 1 and 0, on every pass that gets this far.
            If m_Out(k).Anzahl = 1 Then VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 1, Modus)
            k = 4
            If m_Out(k).Anzahl = 1 Then VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 0, Modus)
            k = 5
            If m_Out(k).Anzahl = 1 Then
                ' Output 5 mirrors the summer-time offset that PA_sonnen_zeiten chose.
                If Toff = 1 Then
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 1, Modus)
                Else
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 0, Modus)
                End If
            End If
            k = 6
            If m_Out(k).Anzahl = 1 Then
                ' Current minute of the day from the computer's local clock. It only matches the
                ' computed times when TzD and the summer-time switch match that clock.
                ti = Int(Now.TimeOfDay.TotalMinutes) 'Zeit jetzt im Minutenzähler gewandelt
                ' Strict comparison. For example, with rise 405 and set 1230, 12:00 (ti = 720)
                ' gives 1, while the exact rise minute 405 gives 0.
                If ti > x_Sonnenaufgang And ti < x_Sonnenuntergang Then
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 1, Modus)
                Else
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 0, Modus)
                End If
            End If
            k = 7
            If m_Out(k).Anzahl = 1 Then
                ti = Int(Now.TimeOfDay.TotalMinutes) 'Zeit jetzt im Minutenzähler gewandelt
                ' The inverse of output 6 for the same comparison.
                If ti > x_Sonnenaufgang And ti < x_Sonnenuntergang Then
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 0, Modus)
                Else
                    VDF.WriteBitB(m_Out(k).GR, m_Out(k).PV, m_Out(k).Offset, 1, 1, Modus)
                End If
            End If
        End If
Verlassen:
        ' y is never assigned, so every path returns 0.
        Return y
    End Function
    '========================================================================================================================================
    ' Ende Sonnen Up Down
    '========================================================================================================================================
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            FB_Vendor = "Jan Beispiel"
        End Get

    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2016 Beispiel GmbH, www.beispiel.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            FB_Version = "1.1.0.8"
        End Get
    End Property


    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            FB_IsLicensed = 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the character codes of t and takes the square root. Assigning that to an Integer rounds
    ''' it; for example, "AB" gives 65 + 66 = 131, whose root 11.445 yields "11". Empty input gives
    ''' an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim checksum As Integer
        For i As Integer = 0 To t.Length - 1
            checksum += Asc(t.Substring(i, 1))
        Next
        checksum = Math.Sqrt(checksum)
        Return checksum.ToString

    End Function


    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index n here describes the input that FB_Execute reads from m_IN(n + 1), judging by the
    ''' order and the comments in both.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 'breitengrad
                    IN_Parameter_Type = "REAL"
                Case 1 'laengengrad
                    IN_Parameter_Type = "REAL"
                Case 2 'jahr
                    IN_Parameter_Type = "INT"
                Case 3 'monat
                    IN_Parameter_Type = "BYTE"
                Case 4 'tag
                    IN_Parameter_Type = "BYTE"
                Case 5 'timezone difference
                    IN_Parameter_Type = "REAL"
                Case 6 'sommerzeitschaltung
                    IN_Parameter_Type = "BIT"
                Case Else
                    IN_Parameter_Type = "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Int32) As Int32 Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 'Breitengrad 
                    IN_Parameter_Optional = 2
                Case 1 'Längengrad
                    IN_Parameter_Optional = 2
                Case 2 'Jahr
                    IN_Parameter_Optional = 0
                Case 3 'Monat
                    IN_Parameter_Optional = 0
                Case 4 'Tag
                    IN_Parameter_Optional = 0
                Case 5 'Timezone difference
                    IN_Parameter_Optional = 0
                Case 6 'Sommerzeitschaltung
                    IN_Parameter_Optional = 0
                Case Else
                    IN_Parameter_Optional = 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 reports the block's category: CategorieType.math_functions is 3,
                    ' which picks "math_functions" from Categories.
                    IN_Parameter_Description = Categories(CategorieType.math_functions)
                Case 0
                    IN_Parameter_Description = "Latitude"
                Case 1
                    IN_Parameter_Description = "Longitude"
                Case 2
                    IN_Parameter_Description = "Year"
                Case 3
                    IN_Parameter_Description = "Month"
                Case 4
                    IN_Parameter_Description = "Day"
                Case 5
                    IN_Parameter_Description = "TzD"
                Case 6
                    IN_Parameter_Description = "StA"
                Case Else
                    IN_Parameter_Description = ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Int32 Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            IN_Parameter_Length = m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0                                                          ' Ausgang 1 = Sonnenaufgang als Minutenzähler
                    Out_Parameter_Type = "INT"
                Case 1                                                          ' Ausgang 2 = Sonnenuntergang als Minutenzähler
                    Out_Parameter_Type = "INT"
                Case 2                                                          ' Ausgang 3 = immer Ein
                    Out_Parameter_Type = "BIT"
                Case 3                                                          ' Ausgang 4 = immer Aus
                    Out_Parameter_Type = "BIT"
                Case 4
                    Out_Parameter_Type = "BIT"
                Case 5
                    Out_Parameter_Type = "BIT"
                Case 6
                    Out_Parameter_Type = "BIT"
                Case Else
                    Out_Parameter_Type = "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Int32) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0                                                          ' Ausgang 1 = Sonnenaufgang als Minutenzähler
                    Out_Parameter_Description = "up time"
                Case 1                                                          ' Ausgang 2 = Sonnenuntergang als Minutenzähler
                    Out_Parameter_Description = "down time"
                Case 2                                                          ' Ausgang 3 = immer Ein
                    Out_Parameter_Description = "done"
                Case 3                                                          ' Ausgang 4 = immer Aus
                    Out_Parameter_Description = "done neg."
                Case 4
                    Out_Parameter_Description = "summertime"
                Case 5
                    Out_Parameter_Description = "sun is up"
                Case 6
                    Out_Parameter_Description = "sun is down"
                Case Else
                    Out_Parameter_Description = ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Int32) As Int32 Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    OUT_Parameter_Optional = 1
                Case 1
                    OUT_Parameter_Optional = 1
                Case 2
                    OUT_Parameter_Optional = 0
                Case 3
                    OUT_Parameter_Optional = 0
                Case 4
                    OUT_Parameter_Optional = 0
                Case 5
                    OUT_Parameter_Optional = 0
                Case 6
                    OUT_Parameter_Optional = 0
                Case 7
                    OUT_Parameter_Optional = 0
                Case Else
                    OUT_Parameter_Optional = 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Int32 Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Out_Parameter_Length = m_Out_Parameter_Length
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

    Public Property FB_Condition() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            FB_ConditionMust = -1
        End Get
    End Property

    Public Property FB_LanguageID() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property


    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language 0 selects German text; every other ID gets English.
            Select Case m_LanguageID
                Case 0
                    FB_Description = "Sonnenauf-/Untergangszeit"
                Case 1
                    FB_Description = "Sun up an down time"
                Case Else
                    FB_Description = "Sun up an down time"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            FB_Timeout = m_Timeout
        End Get
        Set(ByVal Value As Int32)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            FB_Available_in_CE = True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            FB_Available_in_Win32 = True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            FB_64BitNeeded = False
        End Get
    End Property


    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            FB_GUI = False
        End Get
    End Property


    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            FB_MainForm = m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Init whenever an input or output is linked, because FB_Init runs
    ''' FB_Execute, which reads and writes through this object.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF

        Get
            VDF = m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            CALROZO = m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            VISAMVB = m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

  
End Class
