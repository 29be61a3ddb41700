' Runs one runtime screen form that keeps lists of input fields, labels, hotkeys and scales, and
' tracks which input field is current. The current field is stored twice: as a position in the
' sorted input-field list and as that entry's field number (NR). The two property setters keep
' these in step and repaint the old and new field controls. The KeyDown handler turns Enter and
' matching hotkeys into a simulated left-button press on a CTaster that is flagged as an input
' field. Dispose sets the global BeendenFlag only for screens that are not picture-in-picture.
#Region " Importes "
Imports System.Threading
#End Region

#Region " Namespace CALROZO "
#End Region

#Region " Partial Class frmRuntime "
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form
#End Region

#Region " Variablen "
    Public htCtl As New Dictionary(Of Integer, [Global].CControl)
    Public EinmalHintergrundFüllen As Boolean = False

    Private NoResizeFlag As Boolean = False
    Private hasTransparentControls As Boolean = False
    'allgemeine
    Public m_statusLeisteOffset As Integer = 0
    ''' <summary>
    ''' One status bar instance is created with each form, and the Statusleiste property always
    ''' returns this same instance.
    ''' </summary>
    Public m_statusleiste As New frmStatusleiste
    ' Grafik- und Bildeigenschaften
    Private m_bmpOff As System.Drawing.Bitmap = Nothing
    Private m_pixelBuf As Byte() = Nothing
    Private m_bBildFormat As Boolean = False
    Private m_bBildFormatPoint As Point
    Public m_FormSize As System.Drawing.Size
    Public m_bBildImBild As Boolean = False
    ' Screens oder Bildes für Runtime (Eingabefeld, etc.)
    Private m_bReadOnly As Boolean = False
    Public m_ParentForm As frmRuntime = Nothing
    ''' <summary>
    ''' m_AktuellesEingabeFeld_FeldNummer holds a field number (NR), while m_iAktuellesFeld holds a
    ''' position in m_EingabeFeldliste; the two setters below update both.
    ''' </summary>
    Private m_AltesFeld, m_AktuellesFeldMinimum, m_AktuellesFeldMaximum As Integer
    Private m_AktuellesEingabeFeld_FeldNummer As Integer
    'Bildlisten mit Structuren der Bildobjekte (Balken, Eingabefelder, Label und Taster)
    Private m_EingabeFeldliste As New System.Collections.SortedList
    'Klasse mit Struktur von Skala gefüllt aus Datei (in BildListe(index))
    Private m_SkalaFeldListe As New ArrayList
    ' Struktur der Bildliste
    Public m_iBildIndex As Integer = 0
    Private m_AlteBildNR_Vor_Minimze As Integer = 0
    ' Aktuelles Eingabefeld
    Private m_iAktuellesFeld As Integer
    ' Formfarbeschalter und Formbezeichner im Bild
    Public m_Taster As CTaster
    Private FormFarbschalter_im_Bild As Boolean = False
    Private Bezeichnung_im_Bild As Boolean = False
    ''' <summary>
    ''' This list starts as Nothing and is created by the first AddPressedField call, so
    ''' PressedFields returns Nothing until then.
    ''' </summary>
    Private m_pressedFields As List(Of CSteuerelement)
    Private m_labelFieldsWithStatus As New List(Of CSteuerelement)
    Private PaintBackgroundFlag As Boolean

    Private components As System.ComponentModel.IContainer

    Private m_LabelListe As New ArrayList
    Private m_HotKeyListe As New ArrayList
    Private m_VDFListenEinträge As New ArrayList

    ''' <summary>
    ''' The lookup methods use m_FeldEingabe as scratch and overwrite it on every entry they read,
    ''' so after a call it holds the last entry examined, not necessarily a match.
    ''' </summary>
    Private m_FeldEingabe, m_FeldAlt As EingabeFeldType
    Private m_PaintEventArgs As System.Windows.Forms.PaintEventArgs = Nothing
    Public m_Hintergrundbild As Bitmap
    Private m_strLetzterHGBildPfad As String = String.Empty

    Private m_Graphics As System.Drawing.Graphics
    Friend WithEvents KeyStateTimer As System.Windows.Forms.Timer
    Private WithEvents ActivityTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' The 2 passed here is the queue's initial capacity, not a size limit.
    ''' </summary>
    Private m_cache As New Queue(2)
    Public Container_Collection As New ArrayList
    Private Container_NR As Integer
    Private BinAmAktualisieren As Boolean = False

    Private DBREPORT_Thread As Thread
    Private DBREPORT_Thread_Aufruf As String = ""

    Public DBREPORT_Verriegelung As Boolean = False
    Private BilderstellenFlag As Boolean = False
    Private bEnthältBildFormat As Boolean
    Dim m_analog As CAnalogbalken
    Dim m_ffs As CFormFarbschalter
    Private m_iFlag As Integer = 0
    Private m_iProzent As Integer = 0
    Private m_iTicks As Integer = Environment.TickCount
    Public OldEingabeFeld As Integer

    'Autoabmeldefunktion für Anlagen
    Private m_ActivitySeconds As Integer = 0

    Private _timestamp As DateTime
    Private _errorNr As Integer
    Private _errorSource As String
    Private _errorMsg As String
    Private _dbErrorList As frmDBErrorList

#End Region

#Region " Properties "
    ''' <summary>
    ''' Offset der Statusleiste
    ''' </summary>
    ''' <returns>Integer</returns>
    Public ReadOnly Property StatusLeisteOffset() As Integer
        Get
            Return m_statusLeisteOffset
        End Get
    End Property

    ''' <summary>
    ''' EingabeFeldNR2Index
    ''' </summary>
    Public Function EingabeFeldNR2Index(ByVal FeldNR As Integer) As Integer
        ' Scans the sorted list by position and returns the position of the first entry whose NR
        ' equals FeldNR. For example, with NRs 5, 9 and 12 at positions 0 to 2, NR 9 gives 1 and
        ' NR 7 gives -1; an empty list also gives -1.
        Dim i As Integer
        If Me.Eingabefeldliste.Count > 0 Then
            For i = 0 To Me.Eingabefeldliste.Count - 1
                Me.m_FeldEingabe = Me.Eingabefeldliste.GetByIndex(i)
                If FeldNR = Me.m_FeldEingabe.NR Then
                    Return i
                End If
            Next
        End If
        Return -1
    End Function
    ''' <summary>
    ''' EingabeFeldIndex2NR, liefert für ein Eingabefeld die Feldnummer aus dem Index
    ''' </summary>
    Public Function EingabeFeldIndex2NR(ByVal InX As Integer) As Integer
        ' Only emptiness is checked, so InX must lie between 0 and Count-1, or GetByIndex throws
        ' ArgumentOutOfRangeException.
        If Me.Eingabefeldliste.Count > 0 Then
            Me.m_FeldEingabe = Me.Eingabefeldliste.GetByIndex(InX)
            Return Me.m_FeldEingabe.NR
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Aktuelles Eingabefeld Nummer
    ''' </summary>
    Public Property AktuellesEingabeFeld_FeldNummer() As Integer
        Get
            Return m_AktuellesEingabeFeld_FeldNummer
        End Get
        Set(ByVal Value As Integer)
            ' A matching NR sets both the position and the field number. If nothing matches or the
            ' list is empty, only the position is reset to 0 and the stored field number keeps its
            ' previous value. Nothing is repainted here.
            If Me.Eingabefeldliste.Count > 0 Then
                Dim i As Integer
                For i = 0 To Me.Eingabefeldliste.Count - 1
                    Me.m_FeldEingabe = Me.Eingabefeldliste.GetByIndex(i)
                    If Value = Me.m_FeldEingabe.NR Then
                        Me.m_iAktuellesFeld = i
                        Me.m_AktuellesEingabeFeld_FeldNummer = Value

                        Exit Property
                    End If
                Next
            End If
            Me.m_iAktuellesFeld = 0
        End Set
    End Property

    ''' <summary>
    ''' Aktuelles Eingabefeld
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Property AktuellesEingabeFeld() As Integer
        Get
            Return m_iAktuellesFeld
        End Get
        Set(ByVal value As Integer)

            ' -1 clears the selection without any repaint. Any other value is first tried as a
            ' field number and, if unmatched, used as a position.
            If Me.Eingabefeldliste Is Nothing Then Exit Property

            If value = -1 Then
                Me.m_iAktuellesFeld = -1
                Me.m_AktuellesEingabeFeld_FeldNummer = -1
                Exit Property
            End If
            ' Because field numbers are tried first, a value that is both a valid NR and a valid
            ' position means the NR. For example, with NRs 1, 2 and 3, value 1 selects position 0,
            ' not position 1; with NRs 5, 9 and 12, value 2 selects position 2.
            Dim iIndex As Integer = Me.EingabeFeldNR2Index(value)
            If iIndex > -1 Then value = iIndex

            ' VB keeps this Static local per form instance across calls, so it remembers the last
            ' position that was repainted. It is separate from the public field OldEingabeFeld,
            ' which this setter never touches.
            Static OldEingabeFeld As Integer = -1
            ' Work is only done when the new position differs from the last repainted one or from
            ' the current one.
            If OldEingabeFeld <> value OrElse Me.m_iAktuellesFeld <> value Then
                If Eingabefeldliste.Count > 0 Then
                    ' With exactly one entry, nothing changes, so the position stays at whatever
                    ' it already was.
                    If Eingabefeldliste.Count = 1 Then
                        Exit Property
                    End If
                    ' A position outside 0 to Count-1 is ignored silently, and the current field
                    ' stays as it was.
                    If value > -1 And value < Eingabefeldliste.Count Then
                        ' On the first change, the current position becomes the 'old' one, so the
                        ' previous highlight is repainted.
                        If OldEingabeFeld = -1 Then OldEingabeFeld = Me.m_iAktuellesFeld
                        Dim feldnummer_aktuell As Integer = -1
                        Dim feldnummer_alt As Integer = -1
                        ' One pass over the list resolves both positions to their field numbers. A
                        ' position with no entry leaves its number at -1.
                        For i As Integer = 0 To Eingabefeldliste.Count - 1
                            If i = value Then
                                Me.m_FeldEingabe = Eingabefeldliste.GetByIndex(i)
                                feldnummer_aktuell = Me.m_FeldEingabe.NR
                                m_AktuellesEingabeFeld_FeldNummer = feldnummer_aktuell
                            End If
                            If i = OldEingabeFeld Then
                                Me.m_FeldEingabe = Eingabefeldliste.GetByIndex(i)
                                feldnummer_alt = Me.m_FeldEingabe.NR
                            End If
                        Next

                        Dim aktuell_drawn As Boolean = False
                        Dim alt_drawn As Boolean = False

                        ' The position is stored before the controls repaint, so their paint code
                        ' can compare themselves against the new current field.
                        Me.m_iAktuellesFeld = value

                        ' The new field control is invalidated, focused and shown, while the old
                        ' one is only invalidated so it repaints without the highlight. The loop
                        ' stops once both are found, and if old and new share a number, the same
                        ' control satisfies both.
                        For Each ctl As System.Windows.Forms.Control In Me.Controls
                            If TypeOf ctl Is CSteuerelement Then
                                Dim field As CSteuerelement = CType(ctl, CSteuerelement)
                                If field.Feldnummer = feldnummer_aktuell Then
                                    If feldnummer_aktuell > -1 Then
                                        field.Invalidate()
                                        field.Focus()
                                        field.Show()
                                        aktuell_drawn = True
                                    End If
                                End If

                                If field.Feldnummer = feldnummer_alt Then
                                    If feldnummer_alt > -1 Then
                                        field.Invalidate()
                                        alt_drawn = True
                                    End If
                                End If

                            End If
                            If aktuell_drawn = True AndAlso alt_drawn = True Then
                                Exit For
                            End If

                        Next
                        ' If the old field number could not be resolved, the whole form is
                        ' repainted instead, so no stale highlight remains.
                        If feldnummer_alt = -1 Then Me.Invalidate()
                        OldEingabeFeld = value
                    End If
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property PressedFields() As List(Of CSteuerelement)
        Get
            Return m_pressedFields
        End Get
    End Property

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing as Object. A control already in the
    ''' list (by reference) is not added twice, and a Nothing argument is ignored. Exceptions are
    ''' swallowed.
    ''' </summary>
    Public Function AddPressedField(ByVal se As CSteuerelement)
        Try
            If se Is Nothing Then Exit Function
            If m_pressedFields Is Nothing Then
                m_pressedFields = New List(Of CSteuerelement)
            End If
            If Not m_pressedFields Is Nothing Then
                If m_pressedFields.Contains(se) Then Exit Function
                m_pressedFields.Add(se)
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' This is a no-op when the argument is Nothing, the list was never created, or the control is
    ''' not in the list. Exceptions are swallowed.
    ''' </summary>
    Public Function RemovePressedField(ByVal se As CSteuerelement)
        Try
            If se Is Nothing Then Exit Function
            If m_pressedFields Is Nothing Then Exit Function
            m_pressedFields.Remove(se)
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Liefert Index aus BildListe
    ''' </summary>
    ''' <returns>Integer</returns>
    Public ReadOnly Property BildIndex() As Integer
        Get
            Return m_iBildIndex
        End Get
    End Property

    ''' <summary>
    ''' Parent Form (Screen) zurückliefern
    ''' </summary>
    ''' <returns>frmRuntime (Screen)</returns>
    Public Property ParentForm() As frmRuntime
        Get
            ' The value is returned by assigning to the property name.
            ParentForm = m_ParentForm
            Exit Property
        End Get
        Set(ByVal Value As frmRuntime)
            m_ParentForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Statusleiste
    ''' </summary>
    ''' <returns>frmStatusleiste</returns>
    Public ReadOnly Property Statusleiste() As frmStatusleiste
        Get
            Return m_statusleiste
        End Get
    End Property

    ''' <summary>
    ''' Liste mit Skala
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property SkalaFeldListe() As ArrayList
        Get
            Return m_SkalaFeldListe
        End Get
    End Property

    ''' <summary>
    ''' Eingabefeldliste
    ''' </summary>
    Public ReadOnly Property Eingabefeldliste() As System.Collections.SortedList
        Get
            Return m_EingabeFeldliste
        End Get
    End Property

    ''' <summary>
    ''' Labelliste alle Labelobjekte
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property labelliste() As ArrayList
        Get
            Return m_LabelListe
        End Get
    End Property

    ''' <summary>
    ''' Hotkeyliste alle Hotkeyobjekte
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property HotKeyListe() As ArrayList
        Get
            Return m_HotKeyListe
        End Get
    End Property

    ''' <summary>
    ''' Liest ob Bild Bildformat bzw Teilbild
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property Bildformat() As Boolean
        Get
            Return m_bBildFormat
        End Get
    End Property

    ''' <summary>
    ''' Liest ob Bild im Bild
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property BildImBild() As Boolean
        Get
            Return m_bBildImBild
        End Get
    End Property

#End Region

#Region " Formulardesigner Code "

    Private Sub InitializeComponent()
        Me.KeyStateTimer = New System.Windows.Forms.Timer()
        Me.SuspendLayout()
        '
        'KeyStateTimer
        '
        Me.KeyStateTimer.Enabled = True
        Me.KeyStateTimer.Interval = 10
        '
        'frmRuntime
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(320, 240)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRuntime"
        Me.Text = "CALROZO"
        Me.ResumeLayout(False)

    End Sub
#End Region

#Region " Konstruktoren "


    ''' <summary>
    ''' When the global MouseUnsichtbar flag is set, both Cursor.Hide and ShowCursor(0) are called,
    ''' so the pointer stays hidden on this screen.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If MouseUnsichtbar = True Then
            Cursor.Hide() ' Cursor unsichtbar machen
            ShowCursor(0) ' weicher Hide() z.B. für Bilddesigner
        End If


    End Sub

    ''' <summary>
    ''' The bounds are set after InitializeComponent, so they replace the designer's 320x240 client
    ''' size.
    ''' </summary>
    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If MouseUnsichtbar = True Then
            Cursor.Hide() ' Cursor unsichtbar machen
            ShowCursor(0) ' weicher Hide() z.B. für Bilddesigner
        End If

        Me.Left = x
        Me.Top = y
        Me.Width = w
        Me.Height = h

    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor, then marks the form as picture-in-picture and keeps
    ''' it hidden until a caller shows it.
    ''' </summary>
    Public Sub New(ByVal _BildImBild As Boolean)

        Me.New()
        m_bBildImBild = _BildImBild
        Me.Visible = False

    End Sub

    ''' <summary>
    ''' The base class is disposed first. BeendenFlag is then set only when this form is not
    ''' picture-in-picture, so disposing an embedded screen leaves the global flag alone.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        MyBase.Dispose(disposing)

        If m_bBildImBild = False Then BeendenFlag = True
    End Sub

#End Region

    ''' <summary>
    ''' Prüfung auf Cursor-Tasten
    ''' </summary>
    ''' <param name="sender">Objekt</param>
    ''' <param name="e">Keyboard Argument</param>
    Private Sub frmRuntime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' With MN2 set, Alt+F4 is marked handled. The handler then goes on to the key switch and
        ' the hotkey check like any other key.
        If MN2 Then
            If (e.Modifiers And Keys.Alt) = Keys.Alt AndAlso e.KeyCode = Keys.F4 Then
                e.Handled = True
            End If
        End If

        ' The Tab and arrow cases return before the hotkey check, so hotkeys bound to those keys
        ' never fire. Enter falls through to that check after its own handling.
        Select Case e.KeyCode
            Case Keys.Enter
                ' bei Enter ( Feldnummer der EingabeFeldliste des Formscreens zuweisen und den bzw. Dateneingabe aufrufen )
                If AktuellesEingabeFeld > -1 And AktuellesEingabeFeld < Me.Eingabefeldliste.Count Then
                    Me.m_FeldEingabe = Me.Eingabefeldliste.GetByIndex(AktuellesEingabeFeld)
                    For Each ctl As System.Windows.Forms.Control In fr.Controls
                        If TypeOf ctl Is CSteuerelement Then
                            Dim se As CSteuerelement = CType(ctl, CSteuerelement)
                            If se.Feldnummer = Me.m_FeldEingabe.NR Then
                                If TypeOf se Is CTaster Then
                                    Dim t As CTaster = CType(ctl, CTaster)
                                    If t.Eingabefeld = True Then
                                        ' Assigning the field number through the setter moves the
                                        ' highlight first. The press is then simulated with the
                                        ' left button and one click at the control's Left and Top.
                                        AktuellesEingabeFeld = t.Feldnummer
                                        t.ProcessDownEvent(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, t.Left, t.Top, 0))
                                    End If
                                End If
                                ' The search ends at the first control with a matching field
                                ' number, even when it is not a CTaster or not an input field, in
                                ' which case Enter does nothing.
                                Exit For
                            End If
                        End If
                    Next
                End If
            Case Keys.Tab
                ' TAB nicht durchlassen (blockieren) damit der FOCUS nicht die befehle abfängt
                ' so kann man per Hotkey die Eingabefelder aufrufen
                Exit Sub
            Case Keys.Left, Keys.Right, Keys.Down, Keys.Up
                ' Eingabefelderzugriff mit Cursortasten blockieren (zu empfindlich)
                Exit Sub
        End Select
        ' Hotkey per Liste checken
        If HotKeyListe.Count > 0 Then
            ' Every hotkey is tested and none ends the loop, so several entries bound to the same
            ' key all fire in list order.
            For i As Integer = 0 To HotKeyListe.Count - 1
                Dim _hotkey As Hotkey = CType(HotKeyListe(i), Hotkey)
                Dim Check_Modifier As Boolean = False
                Dim Check_Key As Boolean = False
                ' None matches only when Alt, Control and Shift are all released. Alt, Control and
                ' Shift each require only their own modifier, so an Alt+F2 hotkey also fires on
                ' Alt+Shift+F2. Any other modifier value never matches.
                Select Case _hotkey.Modifier
                    Case Modifier_is.None
                        Check_Modifier = True
                        If e.Alt = True Or e.Control = True Or e.Shift = True Then
                            Check_Modifier = False
                        End If
                    Case Modifier_is.Alt
                        If e.Alt = True Then
                            Check_Modifier = True
                        End If
                    Case Modifier_is.Control
                        If e.Control = True Then
                            Check_Modifier = True
                        End If
                    Case Modifier_is.Shift
                        If e.Shift = True Then
                            Check_Modifier = True
                        End If
                End Select
                ' check the key
                If Check_Modifier = True Then
                    If e.KeyCode = _hotkey.Key Then
                        Check_Key = True
                    End If
                    If Check_Key = True Then
                        ' find the field with feldnummer
                        Dim index_field As Integer = -1
                        ' Picks the first control on this form that carries the hotkey's field
                        ' number. If none exists, the hotkey is ignored.
                        For ii As Integer = 0 To Me.Controls.Count - 1
                            If TypeOf (Me.Controls(ii)) Is CSteuerelement Then
                                Dim se As CSteuerelement = CType(Me.Controls(ii), CSteuerelement)
                                If se.Feldnummer = _hotkey.FeldNr Then
                                    index_field = ii
                                    Exit For
                                End If
                            End If

                        Next
                        If index_field > -1 Then
                            ' Only a CTaster flagged as an input field reacts. It becomes the
                            ' current field and receives the same simulated left-button press as
                            ' on Enter.
                            If TypeOf (Me.Controls(index_field)) Is CTaster Then
                                Dim se As CTaster = CType(Me.Controls(index_field), CTaster)
                                If se.Eingabefeld = True Then
                                    AktuellesEingabeFeld = se.Feldnummer
                                    se.ProcessDownEvent(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, se.Left, se.Top, 0))
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        End If
    End Sub

End Class
