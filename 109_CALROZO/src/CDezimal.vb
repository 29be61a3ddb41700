Option Strict Off
Option Explicit On

Imports System.Speech

''' <summary>
''' Display element that inherits CSteuerelement and overrides its paint, mouse, Aktualisieren and
''' Dispose members, so the base class can drive refresh and input handling through these overrides.
''' </summary>
Public Class CDezimal
    Inherits CSteuerelement

    Private ZentriertImText As Boolean
    Private MinMaxBeachten As Boolean
    Private Null_Wiederholungen() As Integer
    Private Glätten As Boolean
    Private Skalieren As Boolean

    ''' <summary>
    ''' Public field, so code outside the class can write it without going through the Wert
    ''' property. It is a Double while Wert is a Single, and with Option Strict Off a
    ''' Double-to-Single assignment compiles without a cast. Single holds about 7 significant
    ''' digits, so 16777217 would be stored as 16777216.
    ''' </summary>
    Public m_Wert As Double
    Private Texte() As String
    Private Transparent() As Integer
    Private Schriftnamen() As String
    Private ColBack() As System.Drawing.Color
    Private ColFront() As System.Drawing.Color
    Private CmdSchriftgröße As Integer
    Private lngBreite As Integer
    Private lngHöhe As Integer
    Private udtStartadresse As PVADR
    Private udtStartadresse1 As PVADR
    Private dauerhaft As Boolean
    Private M_ConfirmOK As Boolean
    Private Immer_Einschreiben As Double
    Private Letzter_Wert As Double
    Private neuer_Wert As Double
    Private sDezimal As Double
    Private iScale As Integer
    Private dFaktor As Double
    Private m_nativeHandle As IntPtr
    ''' <summary>
    ''' Bitmap, Graphics, SolidBrush and Pen each wrap a GDI+ handle, so they need an explicit
    ''' Dispose rather than waiting for garbage collection.
    ''' </summary>
    Private cbBitMap As Bitmap
    Private cbGraphics As Graphics
    Private cbBrush As SolidBrush
    Private cbPen1 As Pen
    Private cbPen2 As Pen
    Private m_ulLastChangeTime As Long
    Private m_cText As String
    Private m_bRedrawing As Boolean
    ''' <summary>
    ''' Public field, so the initialisation flag can be set or cleared from outside the class.
    ''' </summary>
    Public m_bInitialized As Boolean
    Private m_Blinkzustand As Integer
    Private m_bTempSichtbar As Boolean
    Private e1 As MouseEventArgs
    Private m_sAnzeigetext As String
    Private m_intAnzahlNullen As Integer

    ''' <summary>
    '''Gets or sets der Text, der ausgegeben oder eingelesen wird
    ''' </summary>
    ''' <value>Text, der zur Anzeige weiter transportiert werden soll.</value>
    ''' <returns>Der Text in der Art und Weise, wie es für das jeweilige Objekt angebracht ist.</returns>
    ''' <remarks>Für einige Objekte macht es Sinn, die Einheit als Text mit zu übertragen. So zum
    ''' Beispiel zur Statuszeile, oder bei Dezimalfeldern. Aber auch um die aktuelle Uhrzeit einzulesen
    ''' oder zu setzen. Deshalb können diese Objekte auch auf Text reagieren. Welche Funktion intern
    '''  aus gelöst  wird, hängt dabei von der Aufrufreihenfolge ab. 
    '''    Der Text, der bei Datenänderungen etc. ausgegeben oder gelesen werden soll. 
    '''    Der Text, der bei der linken Maustaste ausgegeben oder gelesen werden soll. 
    '''    Der Text, der bei der rechten Maustaste ausgegeben oder gelesen werden soll. 
    '''    Der Text, wenn das Objekt von der Funktion her blinken soll. 
    '''  So ist also der Hauptanwendungsbereich ebenfalls abgedeckt als auch die eher sekundären
    ''' Funktionen.  </remarks>
    Public Property Einheit() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets der Ankerplatz in der Zelle
    ''' </summary>
    ''' <value>Das Objekt wird am angegebenen Anker ausgerichtet.</value>
    ''' <returns>Die aktuelle Einstellung des Ankers.</returns>
    ''' <remarks>Der Ankerplatz bestimmt, wo sich das Objekt in seiner Zelle befindet.</remarks>
    Public Property Ausrichtung() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    ''' <summary>
    '''Gets die aktuell angezeigte Zeichenkette
    ''' </summary>
    ''' <returns>Die aktuell dargestellte Zeichenkette</returns>
    Public ReadOnly Property Anzeige() As String
        Get

        End Get
    End Property
    ''' <summary>
    '''Gets die aktuell angezeigte Zeichenkette für das Protokoll
    ''' </summary>
    ''' <returns>Die aktuell angezeigte Zeichenkette mit Einheit, Unicode codiert.</returns>
    Public ReadOnly Property AnzeigeProtokoll() As String
        Get

        End Get
    End Property

    ''' <summary>
    '''Gets es wird festgestellt, ob dieses Objekt im Blinkzustand ist 
    '''oder nicht
    ''' </summary>
    Overloads ReadOnly Property Blinken() As Boolean
        Get
            ' Callers always get True here, whatever m_Blinkzustand holds.
            Return True
        End Get
    End Property
    ''' <summary>
    '''Gets or sets die Funktion, die von diesem Objekt im Blinkzustand ausgelöst wird.
    ''' </summary>
    Public Property Funktion() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    '''Gets or sets Gibt die Möglichkeit, die Adressberechnung in den Nebenadressen, 
    '''wie zum Beispiel Schreibadressen und / oder Blinkadressen, zu unterdrücken.
    ''' </summary>
    ''' <value>TRUE, wenn die Adressberechnung ausgeführt werden soll</value>
    Public Overloads Property NebenAdressenBerechnung() As Boolean
        Get
            ' Reads always yield True, which per the summary means the secondary address
            ' calculation is carried out.
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die untere Adresse für die Skalierung.
    ''' </summary>
    ''' <remarks>Hier wird ein Verweis auf die PV-Adresse übergeben, die für die untere Adresse 
    ''' für die Skalierung angegeben ist.</remarks>
    Public Property MinGWAdresse() As PVADR
        Get

        End Get
        Set(ByVal Value As PVADR)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die obere Adresse für die Skalierung.
    ''' </summary>
    ''' <remarks>Hier wird ein Verweis auf die PV-Adresse übergeben, die für die obere Adresse 
    ''' für die Skalierung angegeben ist.</remarks>
    Public Property MaxGWAdresse() As PVADR
        Get

        End Get
        Set(ByVal Value As PVADR)

        End Set
    End Property

    ''' <summary>
    '''Gets or sets die Anzahl der Nachkommastellen, die bei der Eingabe über einen Rechner 
    '''ausgegeben werden.
    ''' </summary>
    ''' <returns>Die aktuelle Anzahl der Nachkommastellen</returns>
    Public Overloads Property Nachkommastellen() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    '''Gets or sets die Anzahl der ausgewiesenen Vorkommastellen, exclusive Nachkommastellen und 
    '''Nachkommapunkt bei der Anzeige über den Computer
    ''' </summary>
    ''' <returns>Die aktuelle Einstellung der Anzahl der Vorkommastellen.</returns>
    Public Overloads Property Vorkommastellen() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die Anzahl der Nachkommastellen, die bei der Anzeige über den Computer
    ''' ausgegeben werden.
    ''' </summary>
    Public Overloads Property Darstellung() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die vier Texte, die abhängig vom Wert angezeigt werden können.
    ''' </summary>
    Public Property Textparameter() As Integer()
        Get

        End Get
        Set(ByVal Value As Integer())

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die vier Hintergrundfarben, die abhängig vom Wert angezeigt werden können.
    ''' </summary>
    Public Property Hintergrundfarben() As System.Drawing.Color()
        Get

        End Get
        Set(ByVal Value As System.Drawing.Color())

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die vier Vordergrundfarben, die abhängig vom Wert angezeigt werden können.
    ''' </summary>
    Public Property Vordergrundfarben() As System.Drawing.Color()
        Get

        End Get
        Set(ByVal Value As System.Drawing.Color())

        End Set
    End Property

    '''<summary> Property, um den numerischen Schlüssel für die akt. Farbeinstellungen zu bekommen 
    ''' </summary>
    ''' <returns> das zu bekommende Ergebnis </returns> 
    Public Overrides Property FüNull() As Byte
        Get

        End Get
        Set(ByVal Value As Byte)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets wenn True dann Darstellung in 3D, sonst Ausgabe in 2D
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Get
            ' Reads always yield True, which per the summary means 3D output.
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets Über Sprache wird umgeschaltet welche Sprache (Deutsch oder
    ''' Englisch) vorgelesen wird
    ''' </summary>
    ''' <value>Zahl für die Sprache</value>
    Public Overloads Property Sprache() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die Größe der Schrift für das Label über dem Feld. 
    ''' </summary>
    Public Overloads Property Schriftgrößen() As Integer()
        Get

        End Get
        Set(ByVal Value As Integer())

        End Set
    End Property
    ''' <summary>
    '''Gets or sets die Schriftart für den Text
    ''' </summary>
    Public Overloads Property Schriftarten() As String()
        Get

        End Get
        Set(ByVal Value As String())

        End Set
    End Property
    ''' <summary>
    '''Gets or sets der Wert des Objektes, als Anzeige
    ''' </summary>
    ''' <value>Wert, mit dem das jeweils aktuelle Objekt angesteuert wird.</value>
    ''' <returns>Der aktuelle Wert des Objektes.</returns>
    Public Overloads Property Wert() As Single
        Get

        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
    '''<summary> Property, um den Maximalen Grenzwert zu bekommen </summary>
    '''<returns> das zu bekommende Ergebnis</returns> 
    Public ReadOnly Property MaxGW() As Decimal
        Get

        End Get
    End Property

    '''<summary> Property, um den Minimalen Grenzwert zu bekommen </summary>
    '''<returns> das zu bekommende Ergebnis </returns> 
    Public ReadOnly Property MinGW() As Decimal
        Get

        End Get
    End Property

    ''' <summary>
    '''Liefert den Fontnamen
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get

        End Get
    End Property
    ''' <summary>
    '''Liefert die Fontstyle als Integer
    ''' </summary>
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get

        End Get
    End Property
    ''' <summary>
    '''Liefert die Fontstyle als System.Drawing.FontStyle
    ''' </summary>
    Public ReadOnly Property GetFontStyle() As System.Drawing.FontStyle
        Get

        End Get
    End Property
    ''' <summary>
    '''Liefert die Fontgröße
    ''' </summary>
    Public ReadOnly Property GetFontSize() As Integer
        Get

        End Get
    End Property
    ''' <summary>
    '''Liefert die Schriftfarbe
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get

        End Get
    End Property
    ''' <summary>
    '''Liefert die Schriftart des Strings
    ''' </summary>
    Private Function ErmittleSchriftart() As System.Drawing.Font

    End Function

    ''' <summary>
    '''Liefert die Schriftart fürs Label 
    ''' </summary>
    Private Function ErmittleFontLabel() As System.Drawing.Font

    End Function
    ''' <summary>
    '''Zustandswechsel des Blinkens
    ''' </summary>
    Public Sub BlinkzustandWechseln()

    End Sub
    ''' <summary>
    '''Objekt sichtbar oder nicht sichtbar schalten
    ''' </summary>
    Private Sub Sichtbar_Unsichtbar(ByVal a As Boolean)

    End Sub

    ''' <summary>
    '''Anzeige zeichnen
    ''' </summary>
    ''' <param name="m_Bitmap">Zeiger auf Bitmap</param>
    Public Sub PaintParent(ByRef m_Bitmap As Bitmap)

    End Sub

    ''' <summary>
    ''' Control.OnPaint raises the Paint event, so handlers attached to Paint on this control only
    ''' run if this override calls MyBase.OnPaint.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Control.OnMouseDown raises the MouseDown event, so external MouseDown handlers only run if
    ''' this override calls MyBase.OnMouseDown.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Control.OnMouseUp raises the MouseUp event, so external MouseUp handlers only run if this
    ''' override calls MyBase.OnMouseUp.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Unlike the protected OnMouseDown, this override is Public, so code outside the control can
    ''' pass mouse events into it.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Public counterpart to OnMouseUp, so code outside the control can pass release events into
    ''' it.
    ''' </summary>
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Property ArrayItem() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    ''' <summary>
    '''Aktualisieren
    ''' </summary>
    Public Overrides Sub Aktualisieren()

    End Sub

    ''' <summary>
    ''' The default background fill happens only if this override calls MyBase.OnPaintBackground.
    ''' Without that call, whatever OnPaint or PaintParent draws must cover the whole client area.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' disposing is True for an explicit Dispose call and False when reached from the finalizer.
    ''' Only in the True case may managed members such as cbBrush or cbBitMap be touched.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If cbGraphics IsNot Nothing Then cbGraphics.Dispose() : cbGraphics = Nothing
                If cbBitMap IsNot Nothing Then cbBitMap.Dispose() : cbBitMap = Nothing
                If cbBrush IsNot Nothing Then cbBrush.Dispose() : cbBrush = Nothing
                If cbPen1 IsNot Nothing Then cbPen1.Dispose() : cbPen1 = Nothing
                If cbPen2 IsNot Nothing Then cbPen2.Dispose() : cbPen2 = Nothing
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
