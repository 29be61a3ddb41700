''' <summary>
''' A custom control that paints itself through an off-screen bitmap: the background colour, then,
''' when Type is Bild, the cached picture named by Daten, then an optional 3D frame. Setting Daten
''' repaints and, once an external process id and window handle are recorded, also sends the text to
''' that window. The mouse handlers copy button state and the parent-relative position into global
''' variables. A click raises OnMediaFeldClick. Dispose frees the bitmap, ends the external process
''' and deletes the region before the base cleanup.
''' </summary>
Public Class CMediaFeld
    Inherits CSteuerelement
#Region "Deklarationen"
    Public Event OnMediaFeldClick(ByVal Sender As CMediaFeld, ByVal x As Integer, ByVal y As Integer)
    Protected bMouseDown As Boolean
    Protected m_Blinken As Boolean
    Private m_BlinkZustand As Boolean
    Private m_3DDarstellung As Boolean = False
    ''' <summary>
    ''' VB array bounds are upper indices, so each of these three arrays holds three entries (0 to
    ''' 2). m_Texte is 8 by 3, the colour arrays have 16 entries and m_Symbole has 8.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    Private m_Texte(7, 2) As String
    Private m_Hintergründe(15) As System.Drawing.Color
    Private m_Vordergründe(15) As System.Drawing.Color
    Private m_Symbol As Boolean
    Private m_Symbole(7) As Bitmap
    Private m_MinWert As Short
    Private m_MaxWert As Short
    Private m_bmpOff As Bitmap = Nothing
    Private m_bInitialized As Boolean = False
    Private m_Daten As String = ""
    Private OldDaten As String = ""
    Private m_PID_Extern As Integer
    Private m_hwnd_Extern As IntPtr
    Private m_Type As Integer
    Private m_RichTextBox As TextBox
    Private m_RichTextBox_Init As Boolean
    Private m_html As WebBrowser
    Private m_html_INIT As Boolean
    Private chwnd As IntPtr
    Private MediaFeld_PLay As Boolean = False
    Private MediaFeld_HTML As Boolean = False
    Private MediaFeld_Text As Boolean = False
    Private MediaFeld_Picture As Boolean = False
    Private MediaFeld_Exe As Boolean = False
    Private MediaFeld_IC As Boolean = False
#End Region
    Public Property Symbole() As Bitmap()
        Get
            Return m_Symbole
        End Get
        Set(ByVal Value As Bitmap())
            m_Symbole = Value
        End Set
    End Property
    Public Property Darstellung_3D() As Boolean
        Get
            Return m_3DDarstellung
        End Get
        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Modus des Medienfelds (Type, aus dem Projekt-Editor); 8 = Bild.
    ''' </summary>
    Public Enum MediaTypeEnum
        Bild = 8
    End Enum

    Public Property Type() As Integer
        Get
            Return m_Type
        End Get
        Set(ByVal value As Integer)
            m_Type = value
        End Set
    End Property
    ''' <summary>
    ''' Clears OldDaten and then goes through the Daten setter, so the value is repainted and
    ''' forwarded exactly as with Daten.
    ''' </summary>
    Public Property DatenNeu() As String
        Get
            Return m_Daten
        End Get
        Set(ByVal Value As String)
            OldDaten = ""
            Daten = Value
        End Set
    End Property
    Public Property Daten() As String
        Get
            Return m_Daten
        End Get
        Set(ByVal Value As String)
            m_Daten = Value
            Invalidate()
            ' Forwarding needs a non-zero process id, a non-zero window handle and non-empty text,
            ' so an empty string only triggers a repaint.
            If m_PID_Extern <> 0 Then
                If m_hwnd_Extern.ToInt32 <> 0 Then
                    If m_Daten.Length > 0 Then
                        ModAPIWrapper.SendMessageData(m_hwnd_Extern, m_Daten)
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' OnPaint clears the whole client area with BackColor itself, so a base background fill would
    ''' only paint the area twice.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' do not paint background with base class
    End Sub

    ''' <summary>
    ''' Paints the whole field in m_bmpOff: the background colour, for type Bild the picture file
    ''' named by Daten (relative to the project folder), and the 3D frame.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Try
            ' Reallocated when missing or when the size changes. Math.Max keeps both sides at
            ' least 1 because a Bitmap cannot have a zero dimension; a 0 by 20 client area gives a
            ' 1 by 20 bitmap.
            If m_bmpOff Is Nothing OrElse m_bmpOff.Size <> ClientSize Then m_bmpOff = New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
            Using g As Graphics = Graphics.FromImage(m_bmpOff)
                g.Clear(BackColor)
                If m_Type = MediaTypeEnum.Bild AndAlso m_Daten.Length > 0 Then
                    ' Daten is taken relative to m_ProjectFolder. The cache returns an Object, so
                    ' only a Bitmap result is drawn, stretched to the full client rectangle.
                    Dim bild As Object = [Global].GetSymbolFromCache(IO.Path.Combine(m_ProjectFolder, m_Daten))
                    If TypeOf bild Is Bitmap Then g.DrawImage(CType(bild, Bitmap), ClientRectangle)
                End If
                If m_3DDarstellung Then Draw3DBorder(Me, g, 0)
            End Using
            ' The finished frame reaches the screen in a single draw. Any exception skips the rest
            ' of the paint without reporting it.
            e.Graphics.DrawImage(m_bmpOff, 0, 0)
        Catch
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        ' Zeroing the id after KillPID means a repeated Dispose call does not try to end the
        ' process again.
        If m_PID_Extern <> 0 Then
            ModAPIWrapper.KillPID(m_PID_Extern)
            m_PID_Extern = 0
        End If
        ' Regions löschen
        DeleteRegion(Me, RGN)
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnClick(e As System.EventArgs)
        ' The coordinates are always passed as 1, 1, not as the actual mouse position.
        RaiseEvent OnMediaFeldClick(Me, 1, 1)
    End Sub
    Public Overrides Sub Aktualisieren()
        Try
            ' A Type of -1 skips the repaint, every other value invalidates, and exceptions are
            ' ignored.
            Select Case Type
                Case -1
                Case Else
                    Invalidate()
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CMediaFeld_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Down only sets flags. MouseMove rewrites all three from the buttons currently held,
            ' and MouseUp clears the released one.
            glbMouseBL = vbLeftButton
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = vbRightButton
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = vbMiddleButton
        End If
    End Sub
    Private Sub CMediaFeld_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        ' Converted to parent coordinates by adding the control's offset; with Left 100 and e.X 5,
        ' glbMouseX becomes 105.
        glbMouseX = Me.Left + e.X
        glbMouseY = Me.Top + e.Y
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = vbLeftButton
        Else
            glbMouseBL = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = vbRightButton
        Else
            glbMouseBR = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = vbMiddleButton
        Else
            glbMouseBM = 0
        End If
    End Sub
    Private Sub CMediaFeld_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        ' Receives the event before the button flags are cleared, so the globals still show the
        ' released button while it runs.
        SetzeSystemEreignisMaustaste(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 0
        End If
    End Sub
End Class
