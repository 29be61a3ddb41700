''' <summary>
''' A clickable recipe button that keeps per-language arrays of fonts, sizes, style codes, colours,
''' images and captions, all indexed by the shared language index m_Sprache. Each array setter
''' stores its value and calls Aktualisieren, which rebuilds colours, font, image and caption from
''' the current index and then requests a repaint. OnPaint draws the cached bitmap and caption.
''' Mouse down and up only toggle the pressed look, and OnClick does nothing. The recipe event is
''' raised only through ProcessUpEvent and extClick, which pass the stored function, overwrite mode
''' and segment to handlers.
''' </summary>
Public Class CRezeptSchalter
    Inherits CSteuerelement
    ''' <summary>
    ''' The control never branches on these values; it only passes the current one through
    ''' OnRezeptSchalterClick.
    ''' </summary>
    Public Enum SchalterFunktion As Integer
        Speichern = 0
        Laden = 1
        Löschen = 2
    End Enum
    Public Event OnRezeptSchalterClick(ByVal Schalter As SchalterFunktion, ByVal Überschreiben As OverwriteRecipeMode, ByVal Segment As Integer)
    Private m_Funktion As SchalterFunktion
    Private m_Segment As Integer
    Private m_Überschreiben As OverwriteRecipeMode

    Private m_Merker1 As Boolean
    Private m_AlsSymbol As Boolean
    Private m_Merker2 As Boolean
    ''' <summary>
    ''' Every per-language array below is indexed by m_Sprache, so each must have more entries than
    ''' the current language index before the getters that read it are used.
    ''' </summary>
    Private m_Textparameter As Integer()
    Private m_Schriftarten As String()
    Private m_Schriftgrößen As Integer()
    ''' <summary>
    ''' The first dimension is the language; only column 0 is read, as the caption.
    ''' </summary>
    Private m_Feldtexte As String(,)
    Private m_Vordergrundfarben As Color()
    Private m_Hintergrundfarben As Color()
    Private m_Darstellung3D As Boolean
    Private m_Symbole As Object()
    Private m_Beschriftung As String
    ''' <summary>
    ''' The image owned by this control; it is replaced only through SetzeBild, which disposes the
    ''' previous image.
    ''' </summary>
    Private m_Bild As Bitmap
    Private m_Gedrückt As Boolean
    Private m_MausArgs As MouseEventArgs
    Private m_Sprache As Integer
    Public Property Überschreiben() As OverwriteRecipeMode
        Get
            Return m_Überschreiben
        End Get
        Set(ByVal value As OverwriteRecipeMode)
            m_Überschreiben = value
        End Set
    End Property
    Public ReadOnly Property Beschriftung() As String
        Get
            Return m_Beschriftung
        End Get
    End Property
    Public Property Segment() As Integer
        Get
            Return m_Segment
        End Get
        Set(ByVal value As Integer)
            m_Segment = value
        End Set
    End Property

    Public Property Funktion() As SchalterFunktion
        Get
            Return m_Funktion
        End Get
        Set(ByVal Value As SchalterFunktion)
            m_Funktion = Value
        End Set
    End Property
    Public Property Symbole() As Object()
        Get
            Return m_Symbole
        End Get
        Set(ByVal value As Object())
            m_Symbole = value

            Aktualisieren()
        End Set
    End Property
    Public Property Feldtexte() As String(,)
        Get
            Return m_Feldtexte
        End Get
        Set(ByVal value As String(,))
            m_Feldtexte = value

            Aktualisieren()
        End Set
    End Property

    Public Property AlsSymbol() As Boolean
        Get
            Return m_AlsSymbol
        End Get
        Set(ByVal value As Boolean)
            m_AlsSymbol = value

            Aktualisieren()

        End Set
    End Property
    ''' <summary>
    ''' This reads and writes the same m_Sprache as Sprache, so setting either one changes the
    ''' language index for every lookup, including those in HoleSchriftart.
    ''' </summary>
    Public Property Ausrichtung() As Integer
        Get
            Return m_Sprache
        End Get
        Set(ByVal value As Integer)
            m_Sprache = value

            Aktualisieren()

        End Set
    End Property
    Public Property Textparameter() As Integer()
        Get
            Return m_Textparameter
        End Get
        Set(ByVal value As Integer())
            m_Textparameter = value

            Aktualisieren()
        End Set
    End Property
    Public Property Hintergrundfarben() As Color()
        Get
            Return m_Hintergrundfarben
        End Get
        Set(ByVal value As Color())
            m_Hintergrundfarben = value

            Aktualisieren()
        End Set
    End Property
    Public Property Vordergrundfarben() As Color()
        Get
            Return m_Vordergrundfarben
        End Get
        Set(ByVal value As Color())
            m_Vordergrundfarben = value

            Aktualisieren()
        End Set
    End Property
    Public Property Darstellung_3D() As Boolean
        Get
            Return m_Darstellung3D
        End Get
        Set(ByVal value As Boolean)
            m_Darstellung3D = value

            Aktualisieren()
        End Set
    End Property
    Public Property Sprache() As Integer
        Get
            Return m_Sprache
        End Get
        Set(ByVal value As Integer)
            m_Sprache = value

            Aktualisieren()
        End Set
    End Property
    Public Property Schriftgrößen() As Integer()
        Get
            Return m_Schriftgrößen
        End Get
        Set(ByVal value As Integer())
            m_Schriftgrößen = value

            Aktualisieren()
        End Set
    End Property
    Public Property Schriftarten() As String()
        Get
            Return m_Schriftarten
        End Get
        Set(ByVal value As String())
            m_Schriftarten = value

            Aktualisieren()
        End Set
    End Property
    ''' <summary>
    ''' None of these getters checks for Nothing or length; an unassigned or too-short array throws
    ''' here.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Return m_Schriftarten(m_Sprache)
        End Get
    End Property
    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Return m_Textparameter(m_Sprache)
        End Get
    End Property
    ''' <summary>
    ''' 1 maps to Bold, 2 to Italic and anything else to Regular. HoleSchriftart instead casts the
    ''' integer straight to FontStyle, so a value of 3 gives Regular here but Bold Italic there.
    ''' </summary>
    Public ReadOnly Property GetFontStyle() As FontStyle
        Get
            'Fettschrift
            Select Case GetFontStyleInteger

                Case 1
                    Return FontStyle.Bold
                Case 2
                    Return FontStyle.Italic
                Case Else
                    Return FontStyle.Regular
            End Select
        End Get
    End Property
    Public ReadOnly Property GetFontSize() As Integer
        Get
            Return m_Schriftgrößen(m_Sprache)
        End Get
    End Property
    ''' <summary>
    ''' Returns the packed ARGB value, e.g. Color.Red gives &amp;HFFFF0000, which is -65536 as an
    ''' Integer.
    ''' </summary>
    Public ReadOnly Property GetForeColor() As Integer
        Get
            Return m_Vordergrundfarben(m_Sprache).ToArgb()
        End Get
    End Property
    ''' <summary>
    ''' Neither constructor sets any visual state; nothing is shown until a setter or extClick runs
    ''' Aktualisieren.
    ''' </summary>
    Public Sub New(ByVal InitValue As Decimal)
        MyBase.New()
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Every setter calls this. Arrays that are still unassigned are skipped. A non-empty
    ''' colour array must have more entries than m_Sprache.
    ''' </summary>
    Public Overrides Sub Aktualisieren()

        ' The colours are applied only when the array is non-empty; an empty or unassigned array
        ' leaves the inherited colour unchanged.
        If m_Hintergrundfarben IsNot Nothing AndAlso m_Hintergrundfarben.Length > 0 Then
            Me.BackColor = m_Hintergrundfarben(m_Sprache)
        End If
        If m_Vordergrundfarben IsNot Nothing AndAlso m_Vordergrundfarben.Length > 0 Then
            Me.ForeColor = m_Vordergrundfarben(m_Sprache)
        End If
        ' The per-language symbol is used only when the array is long enough for the current
        ' index. It is copied with New Bitmap, so SetzeBild later disposes the copy and never the
        ' caller's array entry.
        If m_Symbole IsNot Nothing AndAlso m_Symbole.Length > m_Sprache Then
            ' The font is replaced only when all three font arrays are assigned; their lengths are
            ' not checked.
            If SchriftDatenVorhanden() Then Me.Font = HoleSchriftart()
            SetzeBild(New Bitmap(CType(m_Symbole(m_Sprache), System.Drawing.Bitmap)))
        Else
            If SchriftDatenVorhanden() Then Me.Font = HoleSchriftart()
            ' This loads the default image from a path relative to the working directory. If
            ' loading fails, the exception is swallowed and SetzeBild is not called, so the
            ' previous image stays.
            Try
                SetzeBild(New Bitmap(String.Format("Schaltexte\Buttons\RezeptSpeichern.BMP")))

            Catch ex As Exception
            End Try
        End If

        ' A missing text table becomes a 1×1 array holding Nothing, so the length check below
        ' always has an array to inspect.
        If m_Feldtexte Is Nothing Then
            ReDim m_Feldtexte(0, 0)
        End If

        ' For example, with a 3×2 table and m_Sprache = 1 the caption is element (1,0); with
        ' m_Sprache = 3 it becomes "".
        If m_Feldtexte.GetLength(0) <= m_Sprache Then
            m_Beschriftung = ""
        Else
            m_Beschriftung = m_Feldtexte(m_Sprache, 0)
        End If


        Me.Invalidate()
    End Sub

    Private Function SchriftDatenVorhanden() As Boolean
        Return m_Schriftarten IsNot Nothing AndAlso m_Textparameter IsNot Nothing AndAlso m_Schriftgrößen IsNot Nothing
    End Function

    ''' <summary>
    ''' The old bitmap is disposed before it is replaced; passing Nothing, as Dispose does, just
    ''' releases it.
    ''' </summary>
    Private Sub SetzeBild(ByVal neu As Bitmap)
        If m_Bild IsNot Nothing Then m_Bild.Dispose()
        m_Bild = neu
    End Sub

    '-------------------------------------------------------------------------------
    ' HoleSchriftart
    '-------------------------------------------------------------------------------
    Function HoleSchriftart() As Font
        Dim Family As FontFamily

        ' New FontFamily throws ArgumentException for a font name that is not installed. An
        ' installed family that lacks the requested style falls back to the system default font.
        Family = New FontFamily(m_Schriftarten(Ausrichtung))
        If Not Family.IsStyleAvailable(m_Textparameter(Ausrichtung)) Then
            'Standardschriftart Verwenden
            Return HoleErsatzSchriftart()
        End If

        ' The size and style come from the same language slot as the family name.
        Return New Font(m_Schriftarten(Ausrichtung), m_Schriftgrößen(Ausrichtung), CType(m_Textparameter(Ausrichtung), FontStyle))

    End Function
    '-------------------------------------------------------------------------------
    ' HoleErsatzSchriftart
    '-------------------------------------------------------------------------------
    Function HoleErsatzSchriftart() As Font
        'Standardschriftart Verwenden
        Return New Font(SystemFonts.DefaultFont.Name, m_Schriftgrößen(Ausrichtung), CType(m_Textparameter(Ausrichtung), FontStyle))
    End Function
    '-------------------------------------------------------------------------------
    ' PaintParent
    '-------------------------------------------------------------------------------
    Sub PaintParent(ByRef m_Bitmap As System.Drawing.Bitmap)
        Dim g As Graphics
        ' Nothing is drawn when NR is negative. Any exception inside is swallowed, so the caller's
        ' bitmap may be left unchanged.
        If NR >= 0 Then
            Try
                g = Graphics.FromImage(m_Bitmap)
                Try
                    ' Because the parameter is ByRef, the caller's variable is replaced by
                    ' whatever SimplePaint returns.
                    m_Bitmap = SimplePaint(g)
                Finally
                    g.Dispose()
                End Try
                ' The top-left pixel's colour becomes the transparency key, so every pixel of that
                ' exact colour turns transparent.
                m_Bitmap.MakeTransparent(m_Bitmap.GetPixel(0, 0))

            Catch ex As Exception

            End Try
        End If

    End Sub

    '-------------------------------------------------------------------------------
    ' OnPaintBackground
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        'Wird überschrieben um den Hintergrund mit den Rändern zu zeichen

    End Sub

    '-------------------------------------------------------------------------------
    ' OnPaint
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' No image is drawn until Aktualisieren has set m_Bild. The image fills the whole client
        ' area because the background is never erased.
        If m_Bild IsNot Nothing Then e.Graphics.DrawImage(m_Bild, New Rectangle(0, 0, Width, Height))
        ' When pressed, the image is drawn a second time one pixel lower, which gives the pressed
        ' look until OnMouseUp clears the flag.
        If m_Gedrückt AndAlso m_Bild IsNot Nothing Then
            e.Graphics.DrawImage(m_Bild, New Rectangle(0, 1, Width, Height))

        End If
        ' The caption always uses the system default font with the per-language size and style,
        ' not Me.Font. Both m_Schriftgrößen and m_Textparameter must therefore be assigned before
        ' the control is first painted.
        Using Schrift As Font = HoleErsatzSchriftart()
            ' Text is drawn in black inside the full client rectangle, regardless of the
            ' foreground colour.
            e.Graphics.DrawString(m_Beschriftung, Schrift, Brushes.Black, New Rectangle(0, 0, Width, Height))
        End Using


    End Sub
    '-------------------------------------------------------------------------------
    ' OnMouseDown
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The base handler is not called here. Only the flag and the mouse arguments are kept, and
        ' the repaint shows the offset image.
        m_Gedrückt = True
        m_MausArgs = e
        Invalidate()
    End Sub

    '-------------------------------------------------------------------------------
    ' OnMouseUp
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Wird überschrieben um die Events zu manipulieren
        m_Gedrückt = False
        ' Clearing the flag and repainting restores the unshifted image; no click is raised from
        ' here.
        Invalidate()
    End Sub

    '-------------------------------------------------------------------------------
    ' OnClick
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        'Wird überschrieben um die Events zu manipulieren

    End Sub

    '-------------------------------------------------------------------------------
    ' ProcessDownEvent
    '-------------------------------------------------------------------------------
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    '-------------------------------------------------------------------------------
    ' ProcessUpEvent
    '-------------------------------------------------------------------------------
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

        'Klick hier ausloesen um bei Makro-Aufruf es alleiniges event zu sein
        Me.extClick()


    End Sub
    Sub extClick()
        ' When NR is negative the click is ignored entirely.
        If NR >= 0 Then
            m_Gedrückt = False
            ' The control refreshes before raising the event, so handlers see the current caption
            ' and image for the active language.
            Aktualisieren()
            ' Handlers receive the three stored settings exactly as they were last set through the
            ' properties.
            RaiseEvent OnRezeptSchalterClick(m_Funktion, m_Überschreiben, m_Segment)
        End If
    End Sub

    '-------------------------------------------------------------------------------
    Private Sub CRezeptSchalter_Ereignis(ByVal a As Object, ByVal b As EventArgs)

    End Sub

    '-------------------------------------------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The owned bitmap is released only on explicit disposal, not during finalization.
        If disposing Then SetzeBild(Nothing)
        MyBase.Dispose(disposing)
    End Sub

End Class
