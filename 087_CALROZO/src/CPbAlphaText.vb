' Draws a single-line text field on a PictureBox. Each paint builds a new off-screen bitmap
' holding the background, a sunken 3D border and the text, or one asterisk per character when
' Passwort is set. In odd seconds it adds a green underline cursor right after the text, then
' copies the bitmap to the screen. The appearance properties only store values; ShowCursor stores
' a position and invalidates. The blink depends on repaints, and the class schedules none of its
' own.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Bitmap

Public Class CPbAlphaText
    Inherits PictureBox

#Region " Designer Variable Declarations "
    '****** Eigenschaften
    Private m_Hintergrundfarbe As Color
    Private m_Text As String
    Private m_Schriftart As Font
    Private m_Vordergrund As Color
    Private m_bPasswort As Boolean = False
    '****** Private Variablen
    Private m_Position As Integer

#End Region

#Region "Properties"
    ''' <summary>
    ''' None of the setters below invalidates, so a change appears only at the next repaint.
    ''' </summary>
    Public Property Passwort() As Boolean
        Get
            Return m_bPasswort
        End Get
        Set(ByVal Value As Boolean)
            m_bPasswort = Value
        End Set
    End Property

    Public Property Schriftart() As Font
        Get
            Return m_Schriftart
        End Get
        Set(ByVal Value As Font)
            m_Schriftart = Value
        End Set
    End Property

    Public Property Vordergrund() As Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal Value As Color)
            m_Vordergrund = Value
        End Set
    End Property

    Public Property Hintergrundfarbe() As Color
        Get
            Hintergrundfarbe = m_Hintergrundfarbe
        End Get
        Set(ByVal Value As Color)
            m_Hintergrundfarbe = Value
        End Set
    End Property

    Public Property Feldtext() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property
#End Region

#Region "Öffentliches"
    ''' <summary>
    ''' OnPaint only checks whether Position is at least 1: 0 or less hides the cursor, and any
    ''' larger value shows it, always right after the end of the text.
    ''' </summary>
    Public Sub ShowCursor(ByVal Position As Integer) 'Int32
        '------------------------------------------
        'Methode für das CursorHandling aus der Maske
        'Rückgabe:
        '------------------------------------------
        m_Position = Position
        Me.Invalidate()
    End Sub
#End Region

#Region "Overrides"

    ''' <summary>
    ''' OnPaint covers the whole client area with its bitmap, so no separate background pass is
    ''' needed.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Unterdrückt das Necken des Background durch MyBase.OnPaintBackground(e)
    End Sub

    'Einklinken in das Paint-Event des Steuerelements
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        '------------------------------------------
        'OffScreen-Bitmap 08.02.2011
        '------------------------------------------

        '10.02.2011
        'Deklaration der GDI+Objekte ausserhalb des Try-Catch-Blocks um eine
        'ordnungsgemäße Freigabe im Finally-Block bei einer Exceptions zu ermöglichen  
        Dim OffScreen As Bitmap = Nothing                   'OffScreen-Bitmap 08.02.2011
        Dim GraphicsObj As Graphics = Nothing               'OffScreen-Graphics-Objekt 08.02.2011
        Dim PenRahmen As Pen = Nothing
        Dim PenLight As Pen = Nothing                       'Hellste Stufe beim 3D-Effekt
        Dim PenDark As Pen = Nothing                        'Mittelstufe beim 3D-Effekt
        Dim PenCursor As Pen = Nothing
        Dim BrushText As SolidBrush = Nothing
        Dim HintergrundBrush As SolidBrush = Nothing

        ' MyBase.OnPaint is never called, so the PictureBox Image and any Paint event handlers are
        ' not drawn. Everything on screen comes from the off-screen bitmap, which is created anew
        ' and disposed on every paint.
        Try
            'Bitmaps----------------------------------------------
            'Background
            OffScreen = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            GraphicsObj = Graphics.FromImage(OffScreen)
            PenRahmen = New Pen(SystemColors.WindowFrame)  'Randfarbe kann später parametrisiert werden 
            PenLight = New Pen(SystemColors.ControlLight)
            PenDark = New Pen(SystemColors.ControlDark)
            ' The brush takes BackColor as it is before OnPaint assigns Hintergrundfarbe further
            ' down, so a new Hintergrundfarbe shows only from the following paint on.
            HintergrundBrush = New SolidBrush(Me.BackColor)

            With GraphicsObj
                .FillRectangle(HintergrundBrush, 0, 0, Me.Width, Me.Height) 'Neu 11.06.2006
                ' The dark outline spans 0 to Width-2 and Height-2. This leaves the last pixel
                ' column and row for the WindowFrame lines, while the light lines at 1 give the
                ' inner top-left edge.
                .DrawRectangle(PenDark, 0, 0, (Me.Bounds.Width - 2), (Me.Bounds.Height - 2))

                'Aufbau des 3D-Effekts mit Strichen
                .DrawLine(PenLight, 1, 1, Me.Width - 3, 1)
                .DrawLine(PenLight, 1, 1, 1, Me.Height - 3)

                .DrawLine(PenRahmen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
                .DrawLine(PenRahmen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            End With

            'Texte------------------------------------------------
            Me.BackColor = Hintergrundfarbe 'Notwendig, da .Backcolor von Me Transparenz zugewiesen wird!!!
            '10.02.2011
            Dim TextPos As Point = Point.Empty
            'Position: Aus den projektierten Werten ermitteln
            'Caption
            Dim CaptionText As String = Me.m_Text
            Dim CaptionFont As Font = Me.m_Schriftart
            TextPos.X = 5 'Hardcoded

            ' Centres the text vertically: height 30 and text height 14 give Y 8, while height 25
            ' gives 5.5, which CType rounds to 6.
            TextPos.Y = CType((Me.Height - GraphicsObj.MeasureString(CaptionText, CaptionFont).Height) / 2, Int32)
            'Schrift darstellen

            'BrushText setzen
            '21.02.2011
            BrushText = New SolidBrush(m_Vordergrund)
            '1.05.2007 Cursor
            PenCursor = New Pen(Color.LightGreen)      '20.02.2011
            ' The cursor shows in odd seconds, e.g. second 7, and hides in even ones. An
            ' m_Position below 1 hides it entirely.
            Dim ShowCursor As Boolean = False
            'Sekundenneu 12.07.2007
            If DateTime.Now.Second Mod 2 <> 0 Then ShowCursor = True 'Finger weg von unserem Blinkrhythmus
            'Dummy 1-7-2007
            If m_Position < 1 Then ShowCursor = False 'Dummy

            'Nach der Ermittlung der Zusatzinfos kann das Passwort gezeichnet werden
            If m_bPasswort = True Then
                ' One asterisk per character hides the text but keeps its length, e.g. "abc" is
                ' drawn as "***".
                Dim PasswortString As String = New String("*"c, CaptionText.Length)
                GraphicsObj.DrawString(PasswortString, CaptionFont, BrushText, TextPos.X, TextPos.Y)
                'NEU 12.07.2007
                If ShowCursor = True Then
                    'BUGFIX 12.07.2007 5 statt 3
                    Dim p As Integer = CType(GraphicsObj.MeasureString(PasswortString, CaptionFont).Width, Int32)
                    ' The cursor is a one-pixel-high rectangle 6 pixels above the bottom. It
                    ' starts at the measured text width plus the 5-pixel text offset and is as
                    ' wide as one "*"; the plain branch uses the width of "W" instead.
                    GraphicsObj.DrawRectangle(PenCursor, p + 5, Me.Bounds.Height - 6, CType(GraphicsObj.MeasureString("*", CaptionFont).Width, Int32), 1)
                End If

            Else
                GraphicsObj.DrawString(CaptionText, CaptionFont, BrushText, TextPos.X, TextPos.Y)
                'NEU 12.07.2007
                If ShowCursor = True Then
                    'BUGFIX 12.07.2007 5 statt 3
                    Dim p As Integer = CType(GraphicsObj.MeasureString(CaptionText, CaptionFont).Width, Int32)
                    GraphicsObj.DrawRectangle(PenCursor, p + 5, Me.Bounds.Height - 6, CType(GraphicsObj.MeasureString("W", CaptionFont).Width, Int32), 1)
                End If
            End If

            ' The finished bitmap is copied in a single call, so the screen never shows a
            ' half-drawn state.
            e.Graphics.DrawImage(OffScreen, 0, 0)

        Catch ex As Exception

        Finally
            ' Every GDI+ object is disposed here whether painting succeeded or not. An exception
            ' in the Try is dropped, and if it occurs before the copy, nothing is drawn for that
            ' paint.
            If Not OffScreen Is Nothing Then
                OffScreen.Dispose()
                OffScreen = Nothing
            End If

            If Not GraphicsObj Is Nothing Then
                GraphicsObj.Dispose()
                GraphicsObj = Nothing
            End If

            If Not PenRahmen Is Nothing Then
                PenRahmen.Dispose()
                PenRahmen = Nothing
            End If

            If Not PenLight Is Nothing Then
                PenLight.Dispose()
                PenLight = Nothing
            End If

            If Not PenDark Is Nothing Then
                PenDark.Dispose()
                PenDark = Nothing
            End If

            If Not PenCursor Is Nothing Then
                PenCursor.Dispose()
                PenCursor = Nothing
            End If

            If Not BrushText Is Nothing Then
                BrushText.Dispose()
                BrushText = Nothing
            End If

            If Not HintergrundBrush Is Nothing Then
                HintergrundBrush.Dispose()
                HintergrundBrush = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
