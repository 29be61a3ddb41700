''' <summary>
''' Menu button built on CSchalter. Aufruf is stored as an Integer but exposed as a String, so
''' callers pass values such as "0" or "1".
''' </summary>
Public Class CMenü
	Inherits CSchalter

	''' <summary>
	''' Dieses Ereignis tritt ein, wenn der Menü-Button gedrückt wird. Der Anwendung kann hierauf durch den Aufruf einer entprechenden Funktion,
	''' oder der Anzeige eines Bildes in einer zweiten Bildebene reagieren
	''' </summary>
	Public Event MenüClick(ByVal Index As Integer)
	''' <summary>
	''' Repraesentiert die zentrale Speicherzelle, die zur Synchronisation im Bildwechsel verwendet wird Bildindex<Bildnummer>
	''' </summary>
	Private m_Aufruf As Integer
	''' <summary>
	''' Bestimmt ob das Menü als Popup Window in einem anderen Bild angezeigt werden kann
	''' </summary>
	Private m_bBildImBild As Boolean
	''' <summary>
	''' Bestimmt ob der Menüknopf bedient werden kann. Hiermit ist die Menüauswahl zeitlich sperrbar.
	''' </summary>
	Private m_bGesperrt As Boolean
	''' <summary>
	''' Initialisierung des Menüs, Spezialbehandlung wegen Menüabfrage bei Select Case
	''' </summary>
	Private m_bInitialized As Boolean
	''' <summary>
	''' Wird nur auf True gesetzt, wenn Menü durch explizite Klick aufgerufen wird oder wenn es über das OnKeyup Event durch die
	''' Taste Enter aktiviert wurde. Damit kann verhindert werden, dass die Menüzuständigkeit durch ein OnKeyup	Ereigniss eines
	''' übergeordneten Bildes weitergegeben wird.
	''' </summary>
	Private m_bAufruf As Boolean
	''' <summary>
	''' Repraesentiert die Deklarationen zum Bild der Anzuzeigenden Station
	''' </summary>
	Private m_Bild_Offset_Station As String
	''' <summary>
	''' Repraesentiert die Deklarationen zum Bild des Anzuzeigenden Datenbereichs
	''' </summary>
	Private m_Bild_Offset_Datenbereich As String
	''' <summary>
	''' Repraesentiert die Deklarationen der Anzuzeigenden Startadresse / Offset
	''' </summary>
	Private m_Bild_Offset_Offset As String
	''' <summary>
	''' an dieser X Position wird das Bild im Bild angezeigt
	''' </summary>
	Private m_BildinBild_X As Int32
	''' <summary>
	''' an dieser Y Position wird das Bild im Bild angezeigt
	''' </summary>
	Private m_BildinBild_Y As Int32

	''' <summary>
	''' liest oder setzt die Adresse der Bildnummer Station
	''' </summary>
	Public Property Bild_Offset_Station() As String
		Get
			Return m_Bild_Offset_Station
		End Get
		Set(ByVal Value As String)
			m_Bild_Offset_Station = Value
		End Set
	End Property

	''' <summary>
	''' liest oder setzt die Adresse der Bildnummer des Datenbereichs
	''' </summary>
	Public Property Bild_Offset_Datenbereich() As String
		Get
			Return m_Bild_Offset_Datenbereich
		End Get
		Set(ByVal Value As String)
			m_Bild_Offset_Datenbereich = Value
		End Set
	End Property

	''' <summary>
	''' liest oder setzt die Adresse der Bildnummer des Offsetsm
	''' </summary>
	Public Property Bild_Offset_Offset() As String
		Get
			Return m_Bild_Offset_Offset
		End Get
		Set(ByVal Value As String)
			m_Bild_Offset_Offset = Value
		End Set
	End Property

	''' <summary>
	''' liest oder setzt die X Koodrinate an der das Bild im Bild angezeigt wird
	''' </summary>
	Public Property BildinBild_X() As Int32
		Get
			Return m_BildinBild_X
		End Get
		Set(ByVal Value As Int32)
			m_BildinBild_X = Value
		End Set
	End Property

	''' <summary>
	''' liest oder setzt die Y Koodrinate an der das Bild im Bild angezeigt wird
	''' </summary>
	Public Property BildinBild_Y() As Int32
		Get
			Return m_BildinBild_Y
		End Get
		Set(ByVal Value As Int32)
			m_BildinBild_Y = Value
		End Set
	End Property

	''' <summary>
	''' Liest oder schreibt den Wert des Menü-Knopfes nach Speicherzelle.
	''' Über diesen Eigenschaftswert kann der Menü-Knopf gedrückt, bzw. losgelassen werden.
	''' </summary>
	''' <remarks>Durch Setzen der Eigenschaft 'Aufruf' mit dem Wert 1 wird der der Menü-Knopf nach gedrückt gesetzt.
	''' Anschließend wird die Bedienung aller Menü-Knöpfe gesperrt, da nur ein Menü-Knopf aktiviert sein kann.
	''' Durch Setzen von 'Aufruf' auf 0 wird der Menü-Knopf nicht gedrückt und bedienbar.
	''' Den Wert ungleich 0 und 1 für 'Aufruf' z.B. für die Implementierung eines Touch Screen Interface reserviert,
	''' so dass die Navigation durch den Wert 0 ausgecheckt werden kann.</remarks>
	Public Property Aufruf() As String
		Get
			' The Integer field is returned as its decimal string, e.g. 1 becomes "1", which is
			' the form the setter's guard compares against.
			Return m_Aufruf
		End Get
		Set(ByVal Value As String)
			' The guard reads the stored value through the getter. While it is "1" with BildImBild
			' off, or "0" with BildImBild on, the new value is dropped. VB And/Or evaluate both
			' sides, so the getter runs twice.
			If Not ((Aufruf = "1" And Not BildImBild) Or (Aufruf = "0" And BildImBild)) Then
				' The string is converted to Integer here; a non-numeric value throws
				' InvalidCastException before anything else happens.
				m_Aufruf = Value
				'beim löschen der Aufrufvariablen keine Aktion, es wird erwartet das das Bild geöffnet (Aufruf=1) wird.
				If CBool(Value) Then
                    ' CBool treats any nonzero number as True, so "1" or "2" both call
                    ' LockMenus(True), while "0" stores the value and calls nothing.
                    LockMenus(True)
                End If
			End If
		End Set
	End Property

    ''' <summary>
    ''' bestimmt, ob MenüKlick Bilder in einem BildimBild angezeigt werden
    ''' </summary>
    Public Property BildImBild() As Boolean
        Set(ByVal Value As Boolean)
            ' The field is stored before Aktualisieren runs so the refresh sees the new mode.
            ' Aktualisieren also runs when the value is unchanged.
            m_bBildImBild = Value
            Aktualisieren()
        End Set
        Get
            Return m_bBildImBild
        End Get
    End Property

    ''' <summary>
    ''' bestimmt, ob das Menü bedient werden kann. Der Menüknopf kann nur im aktiven Zustand bedient werden. Prinzip Retentiv Menü.
    ''' Wenn die Bedienung gesperrt ist kann kein anders Menü den Menündopf aktivieren.
    ''' <remarks>Um die Sperrung aufzuheben, muss die Eigenschaft 'Bedienung' den Wert True haben.
    ''' Damit kann das Menü mindestens einmal in den inaktiven Zustand versetzt werden z.B. durch über die Aufruf-Eigenschaft,
    ''' auf den Wert 0 zu setzen oder durch einen indirekten Aufruf durch einen anderen Menü Knopf.</remarks>
    ''' </summary>
    ''' <remarks>Jeweils der letze Wert von Bedienung wird dauerhaft gespeichert.</remarks>
    Public Property Gesperrt() As Boolean
        Set(ByVal Value As Boolean)
        End Set
        Get
            ' The setter ignores the assigned value, so m_bGesperrt can only change from inside
            ' the class.
            Return m_bGesperrt
        End Get
    End Property

	''' <summary>
	''' Funktion wertet die Keyup Events der Schalters aus
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' Like OnKeyDown above, this override does not call MyBase, so KeyUp handlers attached to the
    ''' control are not raised. The same holds for OnClick, OnMouseDown and OnMouseUp below.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' Function processes the Click event
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Procedure stimuliert Menü abhängig von Menüzustand
    ''' </summary>
    Public Overrides Sub Aktualisieren()

    End Sub

	''' <summary>
	''' Die Funktion verwendung gewöhnliches Retentiv Energieflußobjekt
	''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

	''' <summary>
	''' Die Funktion verwendung gewöhnliches Retentiv Energieflußobjekt
	''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' The empty body replaces whatever CSchalter does for a down event.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)


    End Sub

    ''' <summary>
    ''' The empty body replaces whatever CSchalter does for an up event.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)


    End Sub

    ''' <summary>
    ''' The body is empty; calling ExtClick has no effect and does not raise MenüClick.
    ''' </summary>
    Public Sub ExtClick()

    End Sub

    Public Overrides ReadOnly Property Blinken() As Boolean
        Get
            ' Always False, whatever the state of Aufruf or Gesperrt.
            Return False
        End Get
    End Property
End Class
