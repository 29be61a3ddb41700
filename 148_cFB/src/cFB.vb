Imports FB_Interfaces
Imports FB_Interfaces.Lannetec


Public Class cFB
	Implements IFB
	Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
           Get
               Return p_ErrorString
           End Get
           Set(ByVal value As String)
               p_ErrorString = value
		End Set
       End Property
#Region "Interne Variablen"
       Private Enum Conditions

           FB_No_condition = 0
		FB_Zyklisch = 1										' alle xxx ms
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
		FB_Bildwechsel = 30									' wird vom LANNETEC aufgerufen, wenn ein neues Bild angezeigt wird. (vorher/nachher Modus muss beachtet werden)
		FB_Startabgeschlossen = 31						' wird vom LANNETEC nach dem Starten aller FB's aufgerufen. Eignet sich zum Beispiel um Daten aus SPS's auszulesen. (Nach der Parameter Eingabe)
		FB_Beenden = 32										' wird vom LANNETEC vor dem Schließen des Projektes aufgerufen.
		FB_FehlerCALROZO = 33									' Falls beim FB-start ein CALROZO nicht richtig geladen wurde, wird diese Bedingung aufgerufen. (Hinweis: FB-Ausgang auf n/a Takten !!)
		FB_Feldeingabe = 34     						' wird vom LANNETEC aufgerufen, wenn aktuell ein Websafe-Steuerfeld mit Eingabe markiert ist.
           FB_LayerÄnderung = 35
           FB_LAST = 36   ' letzter Eintrag. Bei neuen Elementen, immer davor einfügen.
       End Enum
       Private Enum CategorieType
           none = 0
           logic = 1
           data_management = 2
           math_functions = 3
           converter = 4
           impulse_signal_gen = 5
           management_ratios = 6
           timer = 7
           control = 8
           handling_input_ass = 9
       End Enum
       ''' <summary>
       ''' The array is indexed by CategorieType values, so its order must match the enum.
       ''' </summary>
       Private Categories() As String = {"none", "logic", "data_management", "math_functions", _
       "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

	' Schnittstellen zum LANNETEC
	Private m_VDF As Lannetec.IVDF
	Private m_DEBUG As Lannetec.IDEBUG
	Private m_CALROZO As Lannetec.IVOK
	Private m_VISAMVB As Lannetec.IVISAMVB
	Private m_Timeout As Integer = 1000                                ' Standardwert in ms
	Private m_Modus As Integer = 0        ' Mode                          (Trigger / Continuous)
	Private m_Error As Integer                                  ' 0=kein Fehler, 1=Fehler
	Private m_Fehlerstring As String                            ' Grund des Fehlers
	Private m_BinNochDran As Boolean                            ' Ausloeser
	Private Helper As Boolean
	Private m_LanguageID As Integer                             ' LCID-ID (ANSI) (German = 1031 / 0x407 // English = 1033 / 0x409)
	Private m_Condition As Integer                            ' Auslöser für dieses Schrittes
       Private m_FB_RunningTime As Long                             ' Zeit, die im Lannetec vergangen ist.
       Private m_FB_NR As Integer
	Private m_IN(255) As Lannetec.IFB.PV_Struct                ' Eingangsstruktur
	Private m_Out(255) As Lannetec.IFB.PV_Struct            ' Ausgangsstruktur
	Private m_Name As String = "CALLARO FB TIMER"
	''' <summary>
	''' Three matches the three described input slots, indices 0 to 2. Keep this in step with
	''' IN_Parameter_Description.
	''' </summary>
	Private m_IN_Parameter_Length As Integer = 3
	''' <summary>
	''' Three matches the three described output slots. Keep this in step with
	''' Out_Parameter_Description.
	''' </summary>
	Private m_Out_Parameter_Length As Integer = 3
	Private m_Counter As Integer
       Private m_Flank_high As Integer
       Private m_Flank_low As Integer
       Private strMessageboxtext As String = ""
       Private p_ErrorString As String = ""
       Private HilfsBit As Boolean = False
#End Region
       Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
		Get
			' Gibt an ob der FB angehalten wurde (angehalten z.B. durch Zuweisen der Zahl -1 bei diesem Parameter)
			' Mit diesen Funktionen kann der FB zur Laufzeit pausiert werden.
		End Get
		Set(ByVal Value As Integer)
			' Setzen des Wertes -1 bringt den FB zum Anhalten
		End Set
	End Property
	Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
		Get
			'0 = Fb wird nicht in einem eigenen Thread ausgeführt.
			'1 = FB wird in einem eigenen thread aufgerufen. 
			Return 0
		End Get
	End Property
	''' <summary>
	''' Entries are copied into fixed 256-slot arrays. Host arrays longer than 256 would throw
	''' IndexOutOfRangeException. Bedingung is not used.
	''' </summary>
	Public Sub FB_Init(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Lannetec.IFB.FB_Init
		Dim i, j As Integer

		For i = 0 To IN_P.Length - 1 ' Eingangsparamter übernehmen
			m_IN(i) = IN_P(i)
		Next i
		For j = 0 To Out_P.Length - 1 ' Ausgangsparamter übernehmen
			m_Out(j) = Out_P(j)
		Next j
	End Sub

	Public Sub FB_Close() Implements Lannetec.IFB.FB_Close

	End Sub

	Public Function FB_Reset() As Integer Implements Lannetec.IFB.FB_Reset

		' Wird beim Reset des VISAMS aufgerufen
	End Function




       Public Function FB_Execute() As Integer Implements Lannetec.IFB.FB_Execute
           Try
               If FB_Paused = -1 Then Exit Function
               ' Input slot 1 is start, 2 is the time and 3 is reset. Output slot 1 is set on
               ' expiry, slot 2 is cleared on expiry and slot 3 shows the running state. Slots
               ' with Anzahl 0 are skipped.
               If m_IN(3).Anzahl > 0 Then
                   ' Reset only clears HilfsBit; it does not clear the start bit. If start is
                   ' still 1, the block below re-arms the timer in the same call with a fresh
                   ' deadline.
                   If m_IN(3).Anzahl > 0 AndAlso VDF.ReadBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1) = 1 Then
                       HilfsBit = False

                   End If
               End If
               ' Output slot 3 is written before the start check. A timer armed in this call
               ' shows as active only on the next call, and a reset seen above clears it in this
               ' call.
               If m_Out(3).Anzahl > 0 Then
                   If HilfsBit = False Then VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                   If HilfsBit = True Then VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
               End If
               If HilfsBit = False Then
                   Dim i As Integer
                   i = 1
                   If m_IN(i).Anzahl > 0 Then
                       If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                           ' HilfsBit is set only after the time is read. If the CInt or the field
                           ' read below throws, the timer stays unarmed.
                           StartTime = GetNow()
                           Dim Zeit As Integer
                           i = 2
                           ' A non-empty constant overrides any linked field. CInt throws on
                           ' non-numeric text and rounds fractions, e.g. "1500.5" gives 1500 and
                           ' "1501.5" gives 1502.
                           If Not (m_IN(2).Konstante Is Nothing) AndAlso m_IN(2).Konstante.Length > 0 Then
                               Zeit = CInt(m_IN(2).Konstante)
                           Else
                               ' Only 16- and 32-bit fields are read. Any other Anzahl leaves
                               ' Zeit at 0, so the timer fires on the first later call where
                               ' GetNow() has moved past the start moment.
                               If m_IN(2).Anzahl = 16 Then
                                   Zeit = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                               End If
                               If m_IN(2).Anzahl = 32 Then
                                   Zeit = VDF.ReadDint(m_IN(i).GR, m_IN(i).PV)
                               End If
                           End If
                           ' From here StartTime holds the deadline, not the start. Example:
                           ' start seen at 10:00:00.000 with Zeit 1500 gives 10:00:01.500.
                           StartTime = StartTime.AddMilliseconds(Zeit)
                           HilfsBit = True
                       End If
                   End If
               Else
                   ' The comparison is strict and is only made when the host calls FB_Execute, so
                   ' the outputs switch on the first call after the deadline, up to one call
                   ' cycle late.
                   If GetNow() > StartTime Then
                       HilfsBit = False
                       VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0)
                       If m_Out(1).Anzahl > 0 Then
                           VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                       End If
                       If m_Out(2).Anzahl > 0 Then
                           VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                       End If
                   End If
               End If
           Catch ex As Exception
               ' Errors are only stored in FB_ErrorText. The function then returns its default of
               ' 0.
               p_ErrorString = ex.ToString
           End Try
       End Function
       Dim m_MilliSecondsInitialized As Boolean
       Private StartTime As System.DateTime
       Private MilliSeconds_offset As Integer
       ''' <summary>
       ''' On CE, DateTime.Now carries no usable milliseconds. This busy-waits for the next second
       ''' boundary, up to one second, and records TickCount Mod 1000 there as the sub-second
       ''' origin.
       ''' </summary>
       Private Sub InitMilliSeconds()
           If m_MilliSecondsInitialized Then Exit Sub
           ' The flag is set before the wait, so the wait runs once per instance even if the
           ' later lines throw.
           m_MilliSecondsInitialized = True
           If Environment.OSVersion.Platform = PlatformID.WinCE Then
               Dim second_old, second_new As Integer
               second_old = Now.Second
               second_new = second_old
               Do While second_new = second_old
                   second_new = Now.Second
               Loop
               MilliSeconds_offset = Environment.TickCount Mod 1000
               ' TickCount goes negative after about 24.9 days of uptime, and Mod keeps the sign,
               ' so 1000 is added to stay in 0..999.
               If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
           End If
       End Sub
       ''' <summary>
       ''' Milliseconds elapsed since the recorded second boundary. Example with offset 300: m 750
       ''' gives 450, and m 100 gives 1000 + 100 - 300 = 800. m equal to the offset gives 0.
       ''' </summary>
       Private Function Milliseconds() As Integer
           Dim result As Integer
           Dim m As Integer
           m = Environment.TickCount Mod 1000
           If m < 0 Then m += 1000
           If m >= MilliSeconds_offset Then
               result = m - MilliSeconds_offset
           Else
               result = 1000 + m - MilliSeconds_offset
           End If
           If result < 0 Then result = 0
           If result > 999 Then result = 999
           Return result
       End Function

       ''' <summary>
       ''' On CE, Milliseconds is added to Now to give sub-second resolution. Other platforms
       ''' return Now unchanged.
       ''' </summary>
       Public Function GetNow() As System.DateTime
           If Environment.OSVersion.Platform = PlatformID.WinCE Then
               ' Das sind die Windows-CE-Geräte, 
               ' auf denen die Milliseconds-Funktion nichts bringt
               InitMilliSeconds()
               Dim n As System.DateTime
               n = System.DateTime.Now
               n = n.AddMilliseconds(Milliseconds)
               Return n
           Else
               Return System.Datetime.Now
           End If
       End Function

	Public Function FB_Execute(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Lannetec.IFB.FB_Execute
		' wird vom LANNETEC nicht benötigt

	End Function

       Public ReadOnly Property FB_Vendor() As String Implements Lannetec.IFB.FB_Vendor
           Get
               Return "M.Muster"
           End Get
       End Property

       Public ReadOnly Property FB_Copyright() As String Implements Lannetec.IFB.FB_Copyright
           Get
               Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
           End Get
       End Property
	Public ReadOnly Property FB_Version() As String Implements Lannetec.IFB.FB_Version
		Get
			Return "1.0.0.4"
		End Get
       End Property
	Public ReadOnly Property FB_DateCreated() As String Implements Lannetec.IFB.FB_DateCreated
		Get
			Return "2016.04.08"
		End Get
       End Property

	Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
		Get
			Return 1
		End Get
	End Property

	Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
		' Hier bitte nach Möglichkeit eine CRC-Prüfung über den eigenen Code durchführen und einen Wert (String) zurückgeben
		' Dieser Code dient zur Integritätsprüfung der FB´s

		If t.Length = 0 Then Return ""
		Dim i As Integer
		Dim x As Integer
		x = 0
		For i = 0 To t.Length - 1
			' The result is the sum of the Asc codes, then the square root rounded by CInt.
			' Example: "AB" gives 65 + 66 = 131, and sqrt is about 11.45, which gives "11". It
			' ignores character order, so "BA" gives the same value. The Integer sum throws
			' OverflowException if the text is long enough.
			x += Asc(t.Substring(i, 1))
		Next i
		x = CInt(Math.Sqrt(x))
		Return x.ToString

	End Function

	Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
		Get
			Return m_FB_RunningTime
		End Get
	End Property

	Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
		Get
			'Types sind:
			' INT, STRING, DWORD, DINT, REAL, BIT
			Select Case Index
				Case 0
					Return "BIT"
				Case 1
					Return "DINT"
				Case 2
					Return "BIT"
				Case Else
					Return "BIT"

			End Select

		End Get
	End Property

	Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
		Get
			' 0 = Optional, 1 = erforderlich, 2 = Konstante(überschreibbar mit Feldnamen oder Wert)
			' muss direkt ein Wert (Konstante) eingetragen sein, muss als Rückgabe der Funktion 2 verwendet werden
               Select Case Index
                   Case 0, 1
                       Return 2
                   Case 2
                       Return 0
                   Case Else
                       Return 0
			End Select
		End Get

	End Property

	Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
		Get
			' Zurückgegeben wird eine Beschreibungmit der der Anwender erkennt, welches die benötigten Werte sind.
               ' Sollte Index auf 0 stehen, wird die max. Anzahl der Parameter abgefragt. Diese muss in der funktion IN_Parameter_Length
               ' zurück gegeben werden. Es muss dort also die Anzahl aller Inparameter zurück gegeben werden - sonst ist es nich möglich
               ' den FB im LANNETEC korrekt einzubinden.
               Select Case Index
                   ' Index -1 returns the category name, taken from Categories.
                   Case -1
                       Return Categories(CategorieType.timer)
                   Case 0
                       Return "Start"
                   Case 1
                       Return "Time in ms"
                   Case 2
                       Return "Reset"
                   Case Else
                       Return ""
               End Select
		End Get

	End Property

	Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
		Get
			Return m_IN_Parameter_Length
		End Get
	End Property

      
       Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
           Get
               'Types sind:
               ' INT, STRING, DWORD, DINT, REAL, BIT
               Select Case Index
                   Case 0, 1, 2
                       Return "BIT"
                   Case Else
                       Return "BIT"

               End Select

           End Get
       End Property

       Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
           Get
               ' Zurückgegeben wird eine Beschreibungmit der der Anwender erkennt, welches die benötigten Werte sind.
               ' Sollte Index auf 0 stehen, wird die max. Anzahl der Parameter abgefragt.
               Select Case Index
                   Case 0
                       Return "ON"
                   Case 1
                       Return "OFF"
                   Case 2
                       Return "active"
                   Case Else
                       Return ""
               End Select
           End Get

       End Property

       Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
           Get
               ' 0 = Optional, 1 = erforderlich, 2 = Konstante(überschreibbar mit Feldnamen oder Wert)
               Select Case Index
                   Case 0
                       Return 1
                   Case 1
                       Return 1
                   Case 2
                       Return 0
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


	Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
		Get
			Return m_Condition
		End Get
		Set(ByVal Value As Integer)
			m_Condition = Value

		End Set
	End Property

       Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
           Get
               ' The block asks for the cyclic condition, because the deadline is only checked
               ' when FB_Execute is called.
               Return Conditions.FB_Zyklisch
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

	Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
		Get
               Select Case m_LanguageID
                   ' Language 0 returns German text, and every other value returns English.
                   Case 0
                       Return "Timer ein/aus"
                   Case 1
                       Return "Timer on/off"
                   Case Else
                       Return "Timer on/off"
               End Select

			' wenn FB_IsLicensed False zurückgibt, kann die Description die Meldung zum Beispiel lauten: 204 Sie sind nicht berechtigt1
		End Get
	End Property

	Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
		Get
			Return m_Name
		End Get
		Set(ByVal value As String)
			m_Name = value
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
		Set(ByVal value As Integer)
			m_Timeout = value
		End Set
	End Property

	Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
		Get
			' Falls dieser WErt auf 0 gesetzt ist, wird dieser FB nur am Win32-Lannetec angeboten
			Return True
		End Get
	End Property

	Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
		Get
			' Falls dieser WErt auf 0 gesetzt ist, wird dieser FB nur am CE-Lannetec angeboten
			Return True
		End Get
	End Property

	Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
		Get
			Return False

		End Get
	End Property

	Private m_MainForm As Object
	Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
		Get
			Return m_MainForm
		End Get
		Set(ByVal value As Object)
			m_MainForm = value
		End Set
	End Property

#Region "Zugriff auf LANNETEC-Schnittstellen"


       Public Property VDF As Lannetec.IVDF Implements Lannetec.IFB.VDF
		Get
			Return m_VDF
		End Get
		Set(ByVal Value As Lannetec.IVDF)
			m_VDF = Value
		End Set
	End Property

	Public Property CALROZO As Lannetec.IVOK Implements Lannetec.IFB.CALROZO
		Get
			Return m_CALROZO
		End Get
		Set(ByVal Value As Lannetec.IVOK)
			m_CALROZO = Value
		End Set
	End Property

	Public Property DEBUG As Lannetec.IDEBUG Implements Lannetec.IFB.DEBUG
		Get
			Return m_DEBUG
		End Get
		Set(ByVal Value As Lannetec.IDEBUG)
			m_DEBUG = Value
		End Set
	End Property

	Public Property VISAMVB() As Lannetec.IVISAMVB Implements Lannetec.IFB.VISAMVB
		Get
			Return m_VISAMVB
		End Get
		Set(ByVal Value As Lannetec.IVISAMVB)
			m_VISAMVB = Value
		End Set
	End Property
#End Region

End Class
