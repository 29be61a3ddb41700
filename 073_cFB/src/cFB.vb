' Colours the day fields of a calendar picture by day of week: when the configured picture number
' matches the value VDF reports, each day of the current year's months that have a field number
' gets the weekday, Saturday or Sunday colour through CALROZO. The host sets VDF and CALROZO, then
' calls FB_Init with the parameter tables. FB_Init copies those tables into m_IN and m_Out and
' records whether the runtime version reported by VDF is new enough, and FB_Execute does nothing
' until that check has passed. Each input is taken either from a constant string or from a VDF
' variable whose width is given by Anzahl. The metadata properties describe the same sixteen
' inputs and two bit outputs to the host, and a separate pair of helpers estimates milliseconds on
' Windows CE for GetNow.
Imports FB_Interfaces.Lannetec


Public Class cFB
    Implements IFB

#Region "Declarations"
  Private m_VDF As IVDF
  Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK

    Private m_VISAMVB As IVISAMVB

  Private m_Timeout As Integer = 1000
  Private m_Modus As Integer = 0

  Private m_Error As Integer
  Private m_Fehlerstring As String

  Private m_BinNochDran As Boolean
  Private Helper As Boolean

  Private m_LanguageID As Integer
  Private m_Condition As Integer 'FB_Conditions
  Private m_FB_RunningTime As Long
  Private m_FB_NR As Integer

  ''' <summary>
  ''' Both tables hold 256 slots (indices 0 to 255). FB_Init copies at most that many entries, and
  ''' FB_Execute reads only inputs 1 to 16 and outputs 1 and 2.
  ''' </summary>
  Private m_IN(255) As IFB.PV_Struct
  Private m_Out(255) As IFB.PV_Struct

  Private m_Name As String = "CALLARO FB WE_Color"
  Private m_IN_Parameter_Length As Integer = 16
  Private m_Out_Parameter_Length As Integer = 2

    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer

  ''' <summary>
  ''' Only FB_Init sets this, and it never clears it. While it is False, FB_Execute returns without
  ''' reading or writing anything.
  ''' </summary>
  Private VOKVERS_OK As Boolean
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private HilfsBit As Boolean = False
    Private Wert As Short = 0
    Private iAktBild As Integer
    ''' <summary>
    ''' Kept between calls: if input 1 has neither a constant nor a 16-bit variable, the value from
    ''' the previous run (0 at first) is compared with the picture number.
    ''' </summary>
    Private SollBild As Integer
    Private ActualDate As Date
    Private Jahr As Integer
    Private Tag As Integer
    Private Datum As String
    Private NormFarbe As Integer
    Private SamFarbe As Integer
    Private SonFarbe As Integer
    Private FeldNummer As Integer
    Private Monat As Integer
    Private MaxTag As Integer
    Private leapyear As Short
    ''' <summary>
    ''' Set by InitMilliSeconds and read by Milliseconds. It stays 0 until calibration has run on
    ''' Windows CE.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Indexed with CategorieType values, so these strings must stay in the enum's order;
    ''' IN_Parameter_Description(-1) depends on that.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", _
         "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}


    Private m_MainForm As Object

#End Region

#Region "Enumeration"

        Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
            Get
                Return p_ErrorString
            End Get
            Set(ByVal value As String)
                p_ErrorString = value
            End Set
        End Property

    Private Enum CategorieType
        none = 0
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

    Private Enum Conditions As Integer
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

#End Region

#Region "Initialisieren"
    ''' <summary>
    ''' If the host passes fewer entries, the remaining slots keep default values, so a missing
    ''' input looks like one with no constant and Anzahl 0, which FB_Execute treats as not supplied.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
    Dim iCVERS As Integer
    Dim iMVERS As Integer
    Dim iLVERS As Integer
    Dim iBVERS As Integer
    Dim iDVERS As Integer
    Dim iFVERS As Integer
    Dim i As Integer
    For i = 0 To Math.Min(255, IN_P.Length - 1) 'Konkrete Deklaration als Eingangspuffer; Blockparameter able to have a length of more than 255
      m_IN(i) = IN_P(i)
    Next
    For i = 0 To Math.Min(255, Out_P.Length - 1) 'Konkrete Deklaration als Ausgangspuffer
      m_Out(i) = Out_P(i)
    Next
    iCVERS = VDF.ReadInt(999, 991)  'Hauptversionsnr.
    iMVERS = VDF.ReadInt(999, 992)  'Unterversion
    iLVERS = VDF.ReadInt(999, 993)  'Unterunterversion
    iBVERS = VDF.ReadInt(999, 994)  'BuildNr der Hauptversion
    iDVERS = VDF.ReadInt(999, 995)  'BuildNr der Submain-Version
      iFVERS = VDF.ReadInt(999, 996) 'FastBuildNr
      ' The check needs major version 11 or higher plus any one of: fast build above 4, submain
      ' build above 0, or third version part above 0. For example, 11 with parts 0 and 0 and fast
      ' build 5 passes, 11,0,0,4 fails, and major 10 always fails.
      If iCVERS >= 11 And iFVERS > 4 Then VOKVERS_OK = True
      If iCVERS >= 11 And iDVERS > 0 Then VOKVERS_OK = True
      If iCVERS >= 11 And iLVERS > 0 Then VOKVERS_OK = True

  

  End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub
  ''' <summary>
  ''' Returns 0 without changing any state.
  ''' </summary>
  Public Function FB_Reset() As Integer Implements IFB.FB_Reset
    Return 0
  End Function

#End Region

#Region "Hauptprogramm"

  ''' <summary>
  ''' Every early exit (paused, version check failed, picture mismatch, negative colour) leaves the
  ''' Try and still returns 0. Exceptions, such as CInt on a non-numeric constant, are caught and
  ''' stored for FB_ErrorText instead of being thrown.
  ''' </summary>
  Public Function FB_Execute() As Integer Implements IFB.FB_Execute
    Dim lEingangsstellung As Integer
        Dim ja As Boolean


    Try
            If FB_Paused = -1 Then Exit Try
            If Not VOKVERS_OK Then Exit Try

            lEingangsstellung = 1
            ja = True
            lEingangsstellung = 1
            ' This pattern repeats for every input below: a non-empty constant string wins and is
            ' converted with CInt. Otherwise a variable of the expected width is read (16-bit with
            ' ReadInt, 32-bit with ReadDint for the colours), and any other width leaves the
            ' preset value.
            If (Not m_IN(lEingangsstellung).Konstante Is Nothing AndAlso m_IN(lEingangsstellung).Konstante.Length > 0) Then
                SollBild = CInt(m_IN(lEingangsstellung).Konstante)
            ElseIf m_IN(lEingangsstellung).Anzahl = 16 Then
                SollBild = VDF.ReadInt(m_IN(lEingangsstellung).GR, m_IN(lEingangsstellung).PV)
            End If

            ' Colouring proceeds only when the picture input equals the value at group 999,
            ' variable 990; otherwise the run ends with no writes and no outputs set.
            iAktBild = VDF.ReadInt(999, 990)

            If Not SollBild = iAktBild Then Exit Try

            lEingangsstellung = 2
            ' The preset of -1 marks a colour as not supplied. An input with no constant and a
            ' width other than 32 bits stops the run here, and so does a negative constant.
            NormFarbe = -1
            If (Not m_IN(lEingangsstellung).Konstante Is Nothing AndAlso m_IN(lEingangsstellung).Konstante.Length > 0) Then
                NormFarbe = CInt(m_IN(lEingangsstellung).Konstante)
            ElseIf m_IN(lEingangsstellung).Anzahl = 32 Then
                NormFarbe = VDF.ReadDint(m_IN(lEingangsstellung).GR, m_IN(lEingangsstellung).PV)
            End If

            If NormFarbe < 0 Then Exit Try

            lEingangsstellung = 3
            SamFarbe = -1
            If (Not m_IN(lEingangsstellung).Konstante Is Nothing AndAlso m_IN(lEingangsstellung).Konstante.Length > 0) Then
                SamFarbe = CInt(m_IN(lEingangsstellung).Konstante)
            ElseIf m_IN(lEingangsstellung).Anzahl = 32 Then
                SamFarbe = VDF.ReadDint(m_IN(lEingangsstellung).GR, m_IN(lEingangsstellung).PV)
            End If

            If SamFarbe < 0 Then Exit Try

            lEingangsstellung = 4
            SonFarbe = -1
            If (Not m_IN(lEingangsstellung).Konstante Is Nothing AndAlso m_IN(lEingangsstellung).Konstante.Length > 0) Then
                SonFarbe = CInt(m_IN(lEingangsstellung).Konstante)
            ElseIf m_IN(lEingangsstellung).Anzahl = 32 Then
                SonFarbe = VDF.ReadDint(m_IN(lEingangsstellung).GR, m_IN(lEingangsstellung).PV)
            End If

            If SonFarbe < 0 Then Exit Try

            ' A year divisible by 100 is a leap year only if it is also divisible by 400. Any
            ' other year is a leap year exactly when it is divisible by 4.
            Jahr = Year(Now)
            If ((Jahr Mod 4) = 0) And ((Jahr Mod 100) = 0) Then
                If (Jahr Mod 400) = 0 Then
                    leapyear = 1
                Else
                    leapyear = 0
                End If
            Else
                If (Jahr Mod 4) = 0 Then leapyear = 1 Else leapyear = 0
            End If

            ' MaxTag is recomputed for each month so that New Date below never gets an invalid
            ' day; February stops at 28, or 29 in a leap year.
            For Monat = 1 To 12
                MaxTag = 31
                If (Monat = 2) Then
                    MaxTag = 28
                    If leapyear = 1 Then MaxTag = 29
                End If
                If (Monat = 4) Then MaxTag = 30
                If (Monat = 6) Then MaxTag = 30
                If (Monat = 9) Then MaxTag = 30
                If (Monat = 11) Then MaxTag = 30

                ' Month inputs sit in slots 5 to 16 (January to December). A negative or missing
                ' field number skips only that month, and the other months are still coloured.
                lEingangsstellung = 4 + Monat
                FeldNummer = -1

                If (Not m_IN(lEingangsstellung).Konstante Is Nothing AndAlso m_IN(lEingangsstellung).Konstante.Length > 0) Then
                    FeldNummer = CInt(m_IN(lEingangsstellung).Konstante)
                ElseIf m_IN(lEingangsstellung).Anzahl = 16 Then
                    FeldNummer = VDF.ReadInt(m_IN(lEingangsstellung).GR, m_IN(lEingangsstellung).PV)
                End If

                If FeldNummer < 0 Then Continue For

                ' Days map to consecutive field numbers starting at the month's field: with
                ' January's field at 100, day 1 writes field 100 and day 31 writes field 130.
                For Tag = 1 To MaxTag

                    Datum = "#" & Tag.ToString & "/" & Monat.ToString & "/" & Jahr.ToString & "#"
                    ActualDate = New Date(Jahr, Monat, Tag)
                    ' With Monday as the first day of the week, DatePart returns 1 for Monday
                    ' through 7 for Sunday. So 6 and 7 select the Saturday and Sunday colours, and
                    ' 1 to 5 select the weekday colour.
                    Wert = DatePart(DateInterval.Weekday, ActualDate, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)

                    Select Case Wert
                        Case 6 'sat = 6
                            CALROZO.WriteFattr(FeldNummer + Tag - 1, 8, SamFarbe)

                        Case 7 'sonntag  = 7
                            CALROZO.WriteFattr(FeldNummer + Tag - 1, 8, SonFarbe)

                        Case Else
                            CALROZO.WriteFattr(FeldNummer + Tag - 1, 8, NormFarbe)

                    End Select
                Next


            Next

            ' Reached only after all months are written. Output 1 is set to 1 and output 2 to 0,
            ' each only when its parameter is bound to a single bit (Anzahl 1).
            VDF.WriteInt(999, 1, 1, 0)
            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)

            If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)




    Catch ex As Exception
      ' Only the exception text is kept and the return value stays 0, so callers must read
      ' FB_ErrorText to notice a failure.
      p_ErrorString = ex.ToString
    End Try

    Return 0
  End Function

    ''' <summary>
    ''' The Static flag makes calibration run once per instance, and it is set before the platform
    ''' test. The busy-wait loop spins until Now.Second changes, so the first call can block for up
    ''' to one second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static InitMSEnabled As Boolean
        If InitMSEnabled = True Then Exit Sub

        InitMSEnabled = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then

            Dim zeit As Integer = 0
            Dim zeit_start As Integer = 0

            zeit = Now.Second
            zeit_start = zeit
            While zeit_start = zeit
                zeit_start = Now.Second
            End While

            ' TickCount mod 1000 at the start of a second is the offset that is later subtracted
            ' to get milliseconds past the second. 1000 is added because TickCount turns
            ' negative after it wraps.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000

        End If

    End Sub

    ''' <summary>
    ''' Gives the milliseconds since the calibrated second boundary. It takes TickCount modulo 1000,
    ''' corrects a negative remainder, subtracts the offset with wrap-around and clamps the result
    ''' to 0..999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim iMilliSeconds As Integer

        iMilliSeconds = Environment.TickCount Mod 1000
        If iMilliSeconds < 0 Then
            iMilliSeconds = iMilliSeconds + 1000
        End If

        ' Example with an offset of 300: a remainder of 450 gives 150, and a remainder of 200
        ' gives 1000 + 200 - 300 = 900. A remainder equal to the offset gives 0.
        If iMilliSeconds >= MilliSeconds_offset Then
            Milliseconds = iMilliSeconds - MilliSeconds_offset
        Else
            Milliseconds = 1000 + iMilliSeconds - MilliSeconds_offset
        End If

        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999
    End Function

    ''' <summary>
    ''' On Windows CE this calibrates once and then adds the estimated milliseconds to Now. On other
    ''' platforms it returns Date.Now unchanged.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then

            Call InitMilliSeconds()
            Dim zeit As Date = Now
            zeit = zeit.AddMilliseconds(Milliseconds)
            Return zeit
        Else
            Return Date.Now
        End If
    End Function

  Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute


  End Function
#End Region

#Region "Hilfsprogramme FB_CRC FB_IsLicensed"
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Max Example"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Controls GmbH, www.samplecontrols.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.12.28"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1 ' 0 demo 1 licensed
        End Get
    End Property

  ''' <summary>
  ''' Sums the character codes, takes the square root and rounds with CInt, which rounds halves to
  ''' even. For example, "AB" gives 65 + 66 = 131, whose square root is about 11.45, so the result
  ''' is "11"; an empty string returns "".
  ''' </summary>
  Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
    Dim crc As Integer = 0
    Dim i As Integer
    If t.Length = 0 Then Return ""
    For i = 0 To t.Length - 1
      crc = crc + Asc(t.Substring(i, 1))
    Next
    crc = CInt(Math.Sqrt(crc))
    Return crc.ToString
  End Function
#End Region

#Region "BOTemplate Parameters"

#Region "Properties"

    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    '---------- FB_Parameterbeschriebung : Name, Typ, Optional -----------------------------

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' These types match FB_Execute's reads. Parameter 0 is read as 16-bit, 1 to 3 as
            ' 32-bit and 4 to 15 as 16-bit, each from m_IN one slot higher (parameter n is
            ' m_IN(n+1)).
            Select Case Index
                Case 0
                    IN_Parameter_Type = "INT"
                Case 1, 2, 3
                    IN_Parameter_Type = "DINT"
                Case 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    IN_Parameter_Type = "INT"
                Case Else
                    IN_Parameter_Type = "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' The picture and colours may be given as constants. Month field numbers are optional,
            ' which matches FB_Execute skipping any month that has none.
            Select Case Index
                Case 0, 1, 2, 3
                    IN_Parameter_Optional = IFB.fbenOptional.fbenOptOptional_Constant_allowed
                Case 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    IN_Parameter_Optional = IFB.fbenOptional.fbenOptOptional
                Case Else
                    IN_Parameter_Optional = IFB.fbenOptional.fbenOptRequired
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the block's category instead of a parameter label.
            Select Case Index
                Case -1
                    Return Categories(CategorieType.handling_input_ass)
                Case 0 : Return "Picture no."
                Case 1 : Return "Weekday color"
                Case 2 : Return "Saturday color"
                Case 3 : Return "Sunday color"
                Case 4 : Return "Jan.Field no."
                Case 5 : Return "Feb.Field no."
                Case 6 : Return "Mar.Field no."
                Case 7 : Return "Apr.Field no."
                Case 8 : Return "May.Field no."
                Case 9 : Return "Jun.Field no."
                Case 10 : Return "Jul.Field no."
                Case 11 : Return "Aug.Field no."
                Case 12 : Return "Sep.Field no."
                Case 13 : Return "Oct.Field no."
                Case 14 : Return "Nov.Field no."
                Case 15 : Return "Dec.Field no."

                Case Else : Return ""
            End Select

        End Get
    End Property

    ''' <summary>
    ''' 16 matches descriptions 0 to 15 and m_IN slots 1 to 16.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property


  Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
          Case 0
            Return "BIT"
        Case 1
            Return "BIT"
        Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

  Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            ' After a complete run, "done" is written as 1 through m_Out(1) and "done neg." as 0
            ' through m_Out(2).
            Select Case Index
          Case 0 : Return "done"
        Case 1 : Return "done neg."
      Case Else : Return ""
      End Select
        End Get
    End Property

  Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1 : Return IFB.fbenOptional.fbenOptRequired
                Case Else : Return IFB.fbenOptional.fbenOptRequired
            End Select
        End Get
    End Property

  Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' Language 0 gives German text, and every other ID falls back to English.
            Select Case m_LanguageID
                Case 0 : Return "Wochenende im Kalender färben"
                Case 1 : Return "Color weekend on calander"

                Case Else : Return "Color weekend on calander"
            End Select

        End Get
    End Property


  Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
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


    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get

            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property


    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property


  Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get

            Return False
        End Get
    End Property

  Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


#Region "Properties Regarding the VISAM-Version"

    ''' <summary>
    ''' Must be set before FB_Init, which reads the version values through it; FB_Execute also reads
    ''' inputs and writes outputs through it.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Execute reaches the colouring loop, because every day's colour is
    ''' written through it.
    ''' </summary>
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

  Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property

#End Region
#End Region

#End Region

End Class
