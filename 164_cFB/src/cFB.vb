' Implements a timer block for the host's IFB plugin interface. Each FB_Execute call publishes the
' whole minutes elapsed since a fixed start date. It raises a trigger bit whenever a chosen number
' of minutes has passed since the last trigger, and it turns a minute count back into day, month,
' year, hour and minute outputs. The host hands in parameter descriptors through FB_Init, which
' copies them into the m_IN and m_Out arrays, and sets the VDF property, through which the VDF
' values are read and written. The remaining properties describe the block's parameters, category
' and platform needs to the editor, while the interval timer lives in a Static local of FB_Execute
' that each instance keeps across calls.
Imports System
Imports System.Math

Imports FB_Interfaces

Public Class cFB
	Implements FB_Interfaces.Lannetec.IFB

#Region "Grunddeklarationen (immer erforderlich)"
	' Definitionen für Kategorieliste
	Private Enum CategorieType
		''' <summary>
		''' Values serve as indexes into the Categories array built in New, so the order here and
		''' the order of the names there must stay the same.
		''' </summary>
		none = 0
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

	Private Enum Conditions
		FB_No_condition = 0
		FB_Zyklisch
		FB_VDF_BEDINGUNG
		FB_Sekuendlich
		FB_Sekuendlich_10  'nicht verwenden
		FB_Minütlich ' wenn minütlich FB so suchen.. -> If sNr = 1 then Bed = FB_Sekuendlich
		FB_Minütlich_5
		FB_Minütlich_10	 'nicht verwenden
		FB_Minütlich_15	 ' nicht verwenden
		FB_Stündlich
		FB_Tageswechsel         ' sekündlich wird die Uhrzeit überprüft
		FB_TagesAbschluss
		FB_Wochenwechsel
		FB_Monatswechsel
		FB_Jahreswechsel
		''' <summary>
		''' Pinned to 30, which leaves a gap after FB_Jahreswechsel (14); the members after it
		''' continue at 31, 32 and so on up to FB_LAST at 36.
		''' </summary>
		FB_Bildwechsel = 30
		FB_Startabgeschlossen
		FB_Beenden
		FB_FehlerCALROZO
		FB_Feldeingabe
		FB_LayerÄnderung
		FB_LAST
	End Enum
#End Region
	
	Public Sub New()
		' Ten names, indexes 0 to 9, one per CategorieType member in the same order;
		' IN_Parameter_Description(-1) looks up the timer entry here.
		Categories = New String(9) {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}
	End Sub
	
	Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
		Get
			' Nothing converts to 0 for an Integer, so the getter reports 0, and the setter stores
			' nothing.
			Return Nothing
		End Get
		Set(ByVal Value As Integer)
			' Diese Eigenschaft nur implementieren, wenn zwischen den einzelnen Aufrufen Variablen gespeichert werden! setzen.
		End Set
	End Property
	
	Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
		Get
			Return 0
		End Get
	End Property
	
	''' <summary>
	''' Host data interface; FB_Execute does all its reads and writes through the VDF property that
	''' wraps this field, so the host must set it before the first execute.
	''' </summary>
	Dim m_VDF As FB_Interfaces.Lannetec.IVDF
	
	Dim m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
	
	Dim m_CALROZO As FB_Interfaces.Lannetec.IVOK
	
	Dim m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
	
	' Diese Informationen dem Editor übergeben. nicht löschen
	Dim m_Timeout As Integer = 1000
	
	Dim m_Modus As Integer = 0
	Dim m_Error As Integer
	Dim m_Fehlerstring As String
	Dim m_BinNochDran As Boolean
	Dim Helper As Boolean
	
	Dim m_LanguageID As Integer
	'(wird bei allen Aufrufen übergeben!)
	Dim m_Condition As Integer
	Dim m_FB_RunningTime As Long
	
	Dim m_FB_NR As Integer
	
	' Fehler Ausgabe in den CALROZO
	Dim p_ErrorString As String = ""

	' Definitionen der Parameter und Felder
	Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
	
	''' <summary>
	''' Both arrays hold 256 descriptors (indexes 0 to 255), and FB_Init copies the host's arrays
	''' into them, so host arrays longer than 256 do not fit.
	''' </summary>
	Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
	
	'Keine deutschen Umlaute !!
	Dim m_Name As String = "CALLARO FB Minute Index"
	
	''' <summary>
	''' Counts reported to the editor through IN_Parameter_Length and Out_Parameter_Length; they
	''' must match the cases handled in the parameter type and description properties (2 inputs, 7
	''' outputs).
	''' </summary>
	Dim m_IN_Parameter_Length As Integer = 2
	Dim m_Out_Parameter_Length As Integer = 7
	
	Dim Categories() As String
	
	''' <summary>
	''' Copies descriptors element by element starting at index 0; the condition argument is not
	''' stored. FB_Execute reads inputs from m_IN slots 1 and 2 and writes outputs to m_Out slots 1
	''' to 7, so the host arrays must carry the descriptors at those positions.
	''' </summary>
	Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
		For i As Integer = 0 To IN_P.Length - 1
			m_IN(i) = IN_P(i)
		Next i
		For i As Integer = 0 To Out_P.Length - 1
			m_Out(i) = Out_P(i)
		Next i
	End Sub
	
	Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
		
	End Sub
	
	Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
		Get
			' Holds the message of the last general exception caught in FB_Execute until the host
			' reads it or overwrites it.
			FB_ErrorText = p_ErrorString
		End Get
		Set(ByVal Value As String)
			' Rückgabewert für die Fehlstatistik
			p_ErrorString = Value
		End Set
	End Property

	''' <summary>
	''' Has no body, so it returns 0.
	''' </summary>
	Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
		
		' Siehe FB_Modbus_TCP
		
	End Function
	
	''' <summary>
	''' Runs one cycle: it reads the two inputs, writes the elapsed-minute count, sets the trigger
	''' bit when the interval has passed and, for a positive counter input, splits that minute count
	''' into calendar parts. No return value is assigned, so every path returns 0, and results
	''' appear only in the outputs or in FB_ErrorText.
	''' </summary>
	Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
		If FB_Paused = -1 Then
			Exit Function
		End If
		
		Dim i As Integer
		Dim indexMinuten As Integer = 0
		Dim ein_Minuten As Integer = 0
		Dim triggerBit As Boolean = False
		Dim init As Date
		Dim counter_input As Integer = 0
		Dim counter As Integer = 0
		
		Try
			'Parameter auslesen ------------------------------------------------------------------------------------------
			If m_IN(1).Konstante IsNot Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
				' A non-empty constant wins over the VDF address. CType throws for non-numeric
				' text, which lands in the general Catch before any output is written.
				indexMinuten = CType(m_IN(1).Konstante, Integer)
			Else
				' Read as INT, matching IN_Parameter_Type(0).
				indexMinuten = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
			End If
			'ein Minuten  wert lesen
			If m_IN(2).Konstante IsNot Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
				counter_input = CType(m_IN(2).Konstante, Integer)
			Else
				' Read as DINT, matching IN_Parameter_Type(1).
				counter_input = VDF.ReadDint(m_IN(2).GR, m_IN(2).PV)
			End If
			
			' With an interval of 0 the check further down (difference >= 0) would be true on
			' every call; forcing 1 limits the trigger to at most once per minute.
			If indexMinuten <= 0 Then
				indexMinuten = 1
			End If
			
			' Common start point for the elapsed-minute output and the counter conversion, so both
			' count minutes from the same moment.
			Dim startDatum As New Date(2021, 1, 1, 0, 0, 0)
			Dim jetzt As Date = Now
			' Rebuilt from the parts of Now so that the fraction of a second is dropped before
			' subtracting.
			Dim aktuellZeit As New Date(jetzt.Year, jetzt.Month, jetzt.Day, jetzt.Hour, jetzt.Minute, jetzt.Second)
			Dim uhrzeit As TimeSpan = aktuellZeit - startDatum
			' The Double is cut down to whole elapsed minutes. For example,
			' 2021-01-01 00:01:40 gives 1.67 and writes 1.
			ein_Minuten = CInt(Floor(uhrzeit.TotalMinutes))
			
			' Trigger Bit ----------------------------------------------------------------------------------------------------------------
			Call VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, ein_Minuten, 1)
			
			' Current state of the trigger bit, read so that the bit is only written when it is
			' still 0.
			If VDF.ReadBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1) = 1 Then
				triggerBit = True
			Else
				triggerBit = False
			End If
			
			init = Date.Now
			' Static local: set to the time of this instance's first call and then kept between
			' calls as the time of the last trigger.
			Static first As Date = Date.Now

			' Minutes since the last trigger, 0 on the first call. With an interval of 5, calls do
			' nothing here until this reaches 5; that call moves first to now and sets the bit.
			Dim myDIFFDT As Long = DateDiff(DateInterval.Minute, first, init)
			
			' Maximale Minuten Wert erreicht? Trigger und reset des counters
			i = indexMinuten
			
			' first moves forward once the minute difference reaches or exceeds the interval.
			If myDIFFDT >= i Then
				' The next interval is measured from this call's time rather than from an exact
				' boundary, so a late call pushes all later triggers back by the same delay.
				first = init
				' Minute erreicht -> trigger
				If Not triggerBit Then
					' Only sets the bit; nothing in this block clears it, so it stays 1 until
					' something else resets it, and meanwhile first still moves on each interval.
					Call VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
				End If
			End If
			
			
			' A counter of 0 or less leaves the five calendar outputs as they were after the
			' previous call.
			If counter_input > 0 Then ' counter einschalten und schreiben
				' Example: 1500 minutes is one day and one hour, so the day comes out one past the
				' start day, the hour is 1, the minute is 0, and the month and year are unchanged.
				Dim zeitstempel As Date = startDatum.AddMinutes(counter_input)
				
				' Slots 3 to 7 correspond to Out_Parameter_Type indexes 2 to 6; the metadata index
				' is always one lower than the m_Out slot.
				Call VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, zeitstempel.Day, 0)
				Call VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, zeitstempel.Month, 0)
				Call VDF.WriteInt(m_Out(5).GR, m_Out(5).PV, zeitstempel.Year, 0)
				Call VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, zeitstempel.Hour, 0)
				Call VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, zeitstempel.Minute, 0)
				
			End If
		Catch ex As ArgumentOutOfRangeException
			' A date out of range from the calculation writes 999 into all five calendar outputs
			' as a marker; writes made earlier in the same call stay as they are.
			Call VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, 999, 0)
			Call VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, 999, 0)
			Call VDF.WriteInt(m_Out(5).GR, m_Out(5).PV, 999, 0)
			Call VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, 999, 0)
			Call VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, 999, 0)
		Catch ex As Exception
			' Any other failure, such as a non-numeric constant or an unset VDF, stores the
			' message for FB_ErrorText; outputs written before the failure keep their new values.
			p_ErrorString = ex.Message
		End Try
	End Function
	
	''' <summary>
	''' Empty overload of the execute method that takes parameter arrays; it touches none of its
	''' arguments and returns 0.
	''' </summary>
	Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
		
	End Function
	
	
	Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
		Get
			' Anbieter
			FB_Vendor = "Erika Mustermann"
		End Get
	End Property
	
	Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
		Get
			FB_Copyright = "(c) 2021 Example GmbH. www.vendor.example"
		End Get
	End Property
	
	Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
		Get
			' MAJOR.MINOR.REVISION.BUILD
			FB_Version = "1.0.0.3"
		End Get
	End Property
	
	Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
		Get
			' Datum der ersten Version YYYY.M.D
			FB_DateCreated = "2021.4.6"
		End Get
	End Property
	
	Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
		Get
			FB_IsLicensed = 1
		End Get
	End Property
	
	''' <summary>
	''' Sums the character codes from Asc, takes the square root and stores it in an Integer, which
	''' rounds. Example: "AB" sums 65 + 66 = 131, the square root is about 11.45, giving "11".
	''' Strings with the same code sum, such as "AB" and "BA", give the same result, and an empty
	''' string returns an empty string.
	''' </summary>
	Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
		' Camouflage -> Es wird zumindest fomal der CRC-Algorithmus verwendet
		If t.Length = 0 Then
			FB_CRC = ""
			Exit Function
		End If
		
		Dim i As Integer
		Dim ALocal As Integer
		
		' ASCII Werte der Zeichen summieren
		For i = 0 To t.Length - 1
			ALocal = ALocal + Asc(t.Substring(i, 1))
		Next i
		
		' die Wurzel davon ist als eindeutig genug
		ALocal = System.Math.Sqrt(ALocal)
		FB_CRC = ALocal.ToString()
		
	End Function
	
	Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
		Get
			FB_RunningTime = m_FB_RunningTime
		End Get
	End Property
	
	' === IN- Parameter ==============================================================================================
	Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
		Get
			' Index 0 is the trigger interval and index 1 the counter input; these types must
			' match the ReadInt and ReadDint calls in FB_Execute.
			Select Case Index
				Case 0
					IN_Parameter_Type = "INT"

				Case 1
					IN_Parameter_Type = "DINT"

				Case Else
					IN_Parameter_Type = "INT"
			End Select
		End Get
	End Property
	
	Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
		Get
			'Konstanten z.B.: FB_Optional_Parameter_möglich = 0, , FB_Optional_Parameter_möglich mit Vorschlag = 1
			Select Case Index
				Case 0
					IN_Parameter_Optional = 2
				Case 1
					IN_Parameter_Optional = 0
				Case Else
					IN_Parameter_Optional = 0
			End Select
		End Get
	End Property
	
	Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
		Get
			' Parameterbeschreibung ohne besondere Sonderzeichen ! ,< , > ? , z.B. ` ist problematisch da es das Feldtrennzeichen in BFEs sein kann
			Select Case Index
				' Index -1 is not a parameter: the editor gets the category name, here the timer
				' entry of Categories.
				Case -1 ' ungültig -> Kategoriename
					IN_Parameter_Description = Categories(CategorieType.timer)
				Case 0 'In 1
					IN_Parameter_Description = "trigger interval"
				Case 1
					IN_Parameter_Description = "counter input"
				Case Else
					IN_Parameter_Description = "Value"
			End Select

		End Get
	End Property
	
	Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
		Get
			' Anzahl der benötigten Input-Parametern
			IN_Parameter_Length = m_IN_Parameter_Length
		End Get
	End Property
	
	' === Out- Parameter ============================================================ ========================================================
	
	Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
		Get
			' Index 0 is the minute count written with WriteDint, index 1 the trigger bit, and
			' indexes 2 to 6 the calendar parts written with WriteInt.
			Select Case Index
				Case 0
					' trigger wert
					Out_Parameter_Type = "DINT"
				Case 1
					'trigger bit
					Out_Parameter_Type = "BIT"
				Case 2 To 6
					'counter day monat year hour minute
					Out_Parameter_Type = "INT"
				Case Else
					Out_Parameter_Type = "DINT"
			End Select
		End Get
	End Property
	
	Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
		Get
			'Parameterbeschreibung ohne besondere Sonderzeichen wie , % ! ? @ # & oder / z.B. `
			' ; # -> Feldtrenner
			Select Case Index
				Case 0
					Out_Parameter_Description = "trigger counter"
				Case 1
					Out_Parameter_Description = "trigger bit"
				Case 2
					Out_Parameter_Description = "counter day"
				Case 3
					Out_Parameter_Description = "counter month"
				Case 4
					Out_Parameter_Description = "coounter year"
				Case 5
					Out_Parameter_Description = " counter hour"
				Case 6
					Out_Parameter_Description = "counter minute"
				Case Else
					Out_Parameter_Description = ""
			End Select

		End Get
	End Property
	
	Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
		Get
			'Konstanten z.B.: FB_Optional_Parameter_möglich = 0, , FB_Optional_Parameter_möglich mit Vorschlag = 1
			' Trigger State Output -> grau darstellen!
			Select Case Index
				Case 0 To 6
					OUT_Parameter_Optional = 0
				Case Else
					OUT_Parameter_Optional = 0
			End Select
		End Get
	End Property
	
	Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
		Get
			Out_Parameter_Length = m_Out_Parameter_Length
		End Get
	End Property
	
	' Ende der Parameterdefinitionen
	' =================================================================================================================
	
	Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
		Get
			' Stored for the host only; FB_Execute does not read it.
			FB_Condition = m_Condition
		End Get
		Set(ByVal Value As Integer)
			m_Condition = Value
		End Set
	End Property
	
	Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
		Get
			'FB_Condition_Must, FB_Condition_Default, FB_Condition_Marked
			FB_ConditionMust = 3
		End Get
	End Property
	
	Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
		Get
			FB_LanguageID = m_LanguageID
		End Get
		Set(ByVal Value As Integer)
			m_LanguageID = Value
		End Set
	End Property
	
	Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
		Get
			' Kurzbeschreibung für die Editierliste und den Editors
			Select Case m_LanguageID
				Case 0 'deutsch
					FB_Description = "Minutenindex"

				Case 1 ' english
					FB_Description = "Minute Index"
				Case Else ' english
					FB_Description = "Minute Index"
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
	
	Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
		Get
			FB_NR = m_FB_NR
		End Get
		Set(ByVal Value As Integer)
			m_FB_NR = Value
		End Set
	End Property
	
	Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
		Get
			' Diese Informationen dem Editor übergeben. nicht löschen falls ein Fehler auftritt.
			FB_Timeout = m_Timeout
		End Get
		Set(ByVal Value As Integer)
			' Starts at 1000 from m_Timeout; FB_Execute does not use it.
			m_Timeout = Value
		End Set
	End Property
	
	' Lauffähig auf:
	
	Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
		Get
			' Microsoft Windows CE  lauffähig?
			FB_Available_in_CE = False
		End Get
	End Property
	
	Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
		Get
			' Microsoft Windows 32 lauffähig?
			FB_Available_in_Win32 = True
		End Get
	End Property
	
	Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
		Get
			' muss auf 64 Bit Rechner laufen?
			' Diese Abfrage wird als letzte Sicherheit erneut kurz vor dem Scharfschalten des Editors für den Favoriten durchgeführt.
			FB_64BitNeeded = False
		End Get
	End Property
	
	'Kann dieses FB auch auf einem Ohne-GUI PC (Blockmode) ausgeführt werden?
	Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
		Get
			FB_GUI = False
		End Get
	End Property
	
	' Zugriff auf die Thinclient "Mainform"
	Dim m_MainForm As Object
	''' <summary>
	''' The Form argument is ignored; a single stored object is returned or replaced whatever is
	''' passed.
	''' </summary>
	Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
		Get
			FB_MainForm = m_MainForm
		End Get
		Set(ByVal Value As Object)
			m_MainForm = Value
		End Set
	End Property
	
	' ------------------------------------------------------------------------------------------------------------------------------------------------------------
	
	''' <summary>
	''' Schnittstelle zum VDF 
	''' </summary>
	Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
		Get
			VDF = m_VDF
		End Get
		Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
			m_VDF = Value
		End Set
	End Property
	
	''' <summary>
	''' Schnittstelle zum CALROZO
	''' </summary>
	Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
		Get
			CALROZO = m_CALROZO
		End Get
		Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
			m_CALROZO = Value
		End Set
	End Property
	
	''' <summary>
	''' Schnittstelle zu objekt DEBUG
	''' </summary>
	Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
		Get
			DEBUG = m_DEBUG
		End Get
		Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
			m_DEBUG = Value
		End Set
	End Property
	
	''' <summary>
	''' Schnittstelle zum VISAMVB
	''' </summary>
	Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
		Get
			VISAMVB = m_VISAMVB
		End Get
		Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
			m_VISAMVB = Value
		End Set
	End Property
	
End Class
