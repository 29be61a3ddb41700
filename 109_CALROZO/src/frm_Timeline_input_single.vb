''' <summary>
''' Holds the settings for one timeline input window: a switch point count with a separate backup
''' count, minimum and maximum limits, an offset and a factor, an effect number, and five
''' index-addressed arrays for field texts, times, values and switch foreground and background
''' colors. The indexed properties grow their arrays on write. On read, they return a default for
''' unset or out-of-range slots. Digit key presses are forwarded to Numerisch_Press. The constructor
''' sets a black background after the designer setup has run.
''' </summary>
Public Class frm_Timeline_input_single
#Region "Declarations"
    ''' <summary>
    ''' Shared, so a single list serves every instance of this form.
    ''' </summary>
    Shared FormArray As New ArrayList

    Dim HintergrundBild As System.Drawing.Bitmap

    Dim _AnzahlSchaltpunkte As Integer
    ''' <summary>
    ''' Kept apart from _AnzahlSchaltpunkte; neither property setter copies one value into the
    ''' other.
    ''' </summary>
    Dim _AnzahlSchaltpunkteBackup As Integer
    Dim _SchaltMoeglichkeitenMin As Integer
    Dim _SchaltMoeglichkeitenMax As Integer
    Dim _Effect As Integer
    Dim EigeneBreite As Integer
    Dim EigeneHoehe As Integer

    Dim BalkenHoch As Boolean
    Dim Draufsatz As Single

    ''' <summary>
    ''' These arrays stay Nothing until their property is first written with an index of zero or
    ''' more.
    ''' </summary>
    Dim _FeldTexte() As Integer
    Dim _Times() As Integer
    Dim AktiverSchalter As Integer

#Region "Farbzuweisungen"
    Dim _SchalterVordergrundfarbe() As System.Drawing.Color
    Dim _SchalterHintergrundfarbe() As System.Drawing.Color
    Dim _Values() As Integer
    Dim SchriftBreite As Integer
    Dim SchriftHoehe As Integer
#End Region

#Region "Variablenfelder"
    ''' <summary>
    ''' Decimal rather than Single avoids binary rounding when whole values are combined with the
    ''' factor.
    ''' </summary>
    Dim _offset As Decimal
    Dim _Faktor As Decimal

    Dim FeldRechteck As System.Drawing.Rectangle
    Dim BalkenRechteck As System.Drawing.Rectangle
    Dim TextRechteck As System.Drawing.Rectangle
#End Region
#End Region

    ''' <summary>
    ''' Location is a structure, so a new Point is assigned instead of changing X and Y in place.
    ''' </summary>
    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Location = New Point(x, y)
    End Sub

#Region "Properties"

    Public Property Anzahl_Schaltpunkte() As Integer
        Get
            Return (_AnzahlSchaltpunkte)

        End Get
        Set(ByVal value As Integer)
            _AnzahlSchaltpunkte = value
        End Set
    End Property
    Public Property Anzahl_Schaltpunkte_Backup() As Integer
        Get
            Return (_AnzahlSchaltpunkteBackup)
        End Get
        Set(ByVal value As Integer)
            _AnzahlSchaltpunkteBackup = value
        End Set
    End Property

    Public Property SchaltMöglichkeiten_Min() As Integer
        Get
            Return _SchaltMoeglichkeitenMin
        End Get
        Set(ByVal value As Integer)
            _SchaltMoeglichkeitenMin = value
        End Set
    End Property

    Public Property SchaltMöglichkeiten_max() As Integer
        Get
            Return _SchaltMoeglichkeitenMax
        End Get
        Set(ByVal value As Integer)
            _SchaltMoeglichkeitenMax = value
        End Set
    End Property

    ''' <summary>
    ''' Offset 
    ''' </summary>
    ''' <remarks>Der Minimalwert für das Feld.</remarks>
    Public Property offset() As Decimal
        Get
            Return _offset
        End Get
        Set(ByVal value As Decimal)
            _offset = value
        End Set
    End Property

    ''' <summary>
    ''' Faktor 
    ''' </summary>
    ''' <remarks>Der Multiplikator für die Feldwerte.</remarks>
    Public Property Faktor() As Decimal
        Get
            Return _Faktor
        End Get
        Set(ByVal value As Decimal)
            _Faktor = value
        End Set
    End Property

    ''' <summary>
    ''' Declared Default, so frm(i) on an instance reads or writes FeldTexte(i) directly.
    ''' </summary>
    Default Public Property FeldTexte(ByVal index As Integer) As Integer
        Get
            ' A missing array, a negative index or an index past the end all read as 0, so callers
            ' cannot tell an unset slot from a stored zero.
            If _FeldTexte Is Nothing OrElse index < 0 OrElse index > UBound(_FeldTexte) Then Return 0
            Return _FeldTexte(index)
        End Get
        Set(ByVal value As Integer)
            ' Negative indexes are ignored without an error.
            If index < 0 Then Exit Property
            If _FeldTexte Is Nothing Then
                ReDim _FeldTexte(index)
            ElseIf index > UBound(_FeldTexte) Then
                ' Preserve keeps the existing entries; for example, writing index 4 when UBound is
                ' 1 keeps slots 0 and 1, leaves slots 2 and 3 at 0, and stores the value in slot
                ' 4.
                ReDim Preserve _FeldTexte(index)
            End If
            _FeldTexte(index) = value
        End Set
    End Property

    Public Property SchalterVordergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            ' Color.Empty is also the default value of a Color element, so slots created by a
            ' ReDim gap read the same as out-of-range ones. A stored Color.Black differs from
            ' Color.Empty because IsEmpty is False for it.
            If _SchalterVordergrundfarbe Is Nothing OrElse index < 0 OrElse index > UBound(_SchalterVordergrundfarbe) Then Return Color.Empty
            Return _SchalterVordergrundfarbe(index)
        End Get
        Set(ByVal value As System.Drawing.Color)
            If index < 0 Then Exit Property
            If _SchalterVordergrundfarbe Is Nothing Then
                ReDim _SchalterVordergrundfarbe(index)
            ElseIf index > UBound(_SchalterVordergrundfarbe) Then
                ReDim Preserve _SchalterVordergrundfarbe(index)
            End If
            _SchalterVordergrundfarbe(index) = value
        End Set
    End Property

    Public Property SchalterHintergrundfarbe(ByVal index As Integer) As System.Drawing.Color
        Get
            If _SchalterHintergrundfarbe Is Nothing OrElse index < 0 OrElse index > UBound(_SchalterHintergrundfarbe) Then Return Color.Empty
            Return _SchalterHintergrundfarbe(index)
        End Get
        Set(ByVal value As System.Drawing.Color)
            If index < 0 Then Exit Property
            If _SchalterHintergrundfarbe Is Nothing Then
                ReDim _SchalterHintergrundfarbe(index)
            ElseIf index > UBound(_SchalterHintergrundfarbe) Then
                ReDim Preserve _SchalterHintergrundfarbe(index)
            End If
            _SchalterHintergrundfarbe(index) = value
        End Set
    End Property

    Public Property Effect() As Integer
        Get
            Return _Effect
        End Get
        Set(ByVal value As Integer)
            _Effect = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same grow-on-write and default-on-read rules as FeldTexte, with its own array.
    ''' </summary>
    Public Property Times(ByVal index As Integer) As Integer
        Get
            If _Times Is Nothing OrElse index < 0 OrElse index > UBound(_Times) Then Return 0
            Return _Times(index)
        End Get
        Set(ByVal value As Integer)
            If index < 0 Then Exit Property
            If _Times Is Nothing Then
                ReDim _Times(index)
            ElseIf index > UBound(_Times) Then
                ReDim Preserve _Times(index)
            End If
            _Times(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same rules again; _Values grows independently, so its length need not match _Times.
    ''' </summary>
    Public Property Values(ByVal index As Integer) As Integer
        Get
            If _Values Is Nothing OrElse index < 0 OrElse index > UBound(_Values) Then Return 0
            Return _Values(index)
        End Get
        Set(ByVal value As Integer)
            If index < 0 Then Exit Property
            If _Values Is Nothing Then
                ReDim _Values(index)
            ElseIf index > UBound(_Values) Then
                ReDim Preserve _Values(index)
            End If
            _Values(index) = value
        End Set
    End Property

#End Region

#Region "Formular Events"

    Private Sub frm_Timeline_input_single_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frm_Timeline_input_single_FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frm_Timeline_input_single_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    Private Sub frm_Timeline_input_single_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Only the characters 0 through 9 are passed on; every other key falls through the Select
        ' without action. The Char is widened to String when it is passed as w.
        Select Case e.KeyChar
            Case "0"c To "9"c
                Me.Numerisch_Press(e.KeyChar)
        End Select
    End Sub

    Public Sub Numerisch_Press(ByVal w As String)

    End Sub

    Private Sub DurchlaufenTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Wired by Handles to the designer timer's Tick, but Exit Sub returns at once, so each tick
    ''' has no effect.
    ''' </summary>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        Exit Sub
    End Sub

#Region "OnPaint"
    ''' <summary>
    ''' MyBase.OnPaint is not called, so handlers attached to the Paint event are not raised for
    ''' this form.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub


    ''' <summary>
    ''' Builds a rectangular path from XPos, YPos, Breite and Höhe, clears the whole client area to
    ''' black, then fills the rectangle with a linear gradient from FarbeNeu to FarbeAlt.
    ''' </summary>
    Private Sub FarbAngleichungAndere(ByRef GraphicX As Graphics, ByVal XPos As Integer, ByVal YPos As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal RundiungGradX As Integer, ByVal FarbeAlt As Color, ByVal FarbeNeu As Color)
        ' Die Methode malt:
        Dim schwarzerPinsel As System.Drawing.SolidBrush
        Dim LinearFarbverlauf As System.Drawing.Drawing2D.LinearGradientBrush
        Dim Form As System.Drawing.Drawing2D.GraphicsPath


        Form = New System.Drawing.Drawing2D.GraphicsPath


        Dim FormRechteck As Rectangle

        FormRechteck = New Rectangle(XPos, YPos, Breite, Höhe)

        Form.AddRectangle(FormRechteck)

        schwarzerPinsel = New System.Drawing.SolidBrush(Color.Black)

        ' The black fill covers the entire client rectangle, so anything drawn earlier in the same
        ' Graphics is hidden, not only the gradient's area.
        GraphicX.FillRectangle(schwarzerPinsel, Me.ClientRectangle)

        ' The angle is negated because GDI+ measures it clockwise. For example, RundiungGradX = 90
        ' gives -90, so the gradient runs from the bottom edge in FarbeNeu up to the top edge in
        ' FarbeAlt, while 0 runs left to right.
        LinearFarbverlauf = New System.Drawing.Drawing2D.LinearGradientBrush(FormRechteck, FarbeNeu, FarbeAlt, -RundiungGradX)


        GraphicX.FillPath(LinearFarbverlauf, Form)

    End Sub
#End Region

#End Region

#Region "Benutzertastatur und Benutzermausereignisse"

    Private Sub frm_Timeline_input_single_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim LinienMarkierung As Integer

        ' Divides the pixel Y position by the font's em size to get a row number. For example, Y =
        ' 25 with Size 8.25 gives 3.03, which CInt rounds to 3; CInt uses banker's rounding, so an
        ' exact 2.5 becomes 2.
        LinienMarkierung = CInt(e.Y / Me.Font.Size)
    End Sub
#End Region

#Region "Sonstige lstener"
    ''' <summary>
    '''Initialize 
    ''' </summary>
    ''' <remarks>
    ''' Zur Initializierung</remarks>

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.BackColor = System.Drawing.Color.Black

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it is not attached to any timer by declaration; if it is attached,
    ''' Exit Sub makes it return immediately.
    ''' </summary>
    Private Sub Dauersignaltimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub

    End Sub

#End Region

End Class
