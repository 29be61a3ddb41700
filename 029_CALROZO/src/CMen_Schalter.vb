''' <summary>
''' Same Aufruf guard as CMenü, but storing a nonzero value does not call LockMenus, and BildImBild
''' cannot be set from outside.
''' </summary>
Public Class CMenüSchalter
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
			' Returned as a decimal string, e.g. 0 becomes "0", matching the setter's comparison.
			Return m_Aufruf
		End Get
		Set(ByVal Value As String)
			' A stored "1" while BildImBild is False, or a stored "0" while it is True, makes the
			' setter drop a new value other than "0". Both sides of And/Or are evaluated.
			If Value = "0" OrElse Not ((Aufruf = "1" And Not BildImBild) Or (Aufruf = "0" And BildImBild)) Then
				' Assigning the string converts it to Integer; a non-numeric value throws
				' InvalidCastException and the stored value stays unchanged.
				m_Aufruf = Value
                'beim löschen der Aufrufvariablen keine Aktion, es wird erwartet das das Bild geöffnet (Aufruf=1) wird.
            End If
		End Set
	End Property

    ''' <summary>
    ''' bestimmt, ob MenüKlick Bilder in einem BildimBild angezeigt werden
    ''' </summary>
    Public ReadOnly Property BildImBild() As Boolean
        Get
            ' There is no setter, so only code inside the class can change the mode that the
            ' Aufruf guard depends on.
            Return m_bBildImBild
        End Get
    End Property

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
	''' Funktion wertet die Keyup Events der Schalters aus
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' Like OnKeyDown above, this override skips MyBase, so KeyUp handlers attached to the control
    ''' are not raised. The same holds for OnClick, OnMouseDown and OnMouseUp.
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
    ''' There is no MyBase.OnPaint call, so Paint handlers attached to this control are not raised
    ''' and nothing is drawn here.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)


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

	'Schlüssel ist das Touchpanel
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)


    End Sub

	'Schlüssel ist das Touchpanel
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)


    End Sub

End Class
