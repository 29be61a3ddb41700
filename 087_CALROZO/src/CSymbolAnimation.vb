' Shows a state symbol for a process value, or a web-browser-hosted image when that state has an
' animation path, and lets process values also move and resize the control. Aktualisieren reads
' the values with LesePVA, updates position, size and mode, and then invalidates. OnPaint then
' works in one of two ways. In animated mode it only draws the 3D border around the browser child.
' Otherwise it composes background, symbol, border and overlays into the reused bitmap m_bmpOff
' and copies it to the screen in one call. The fields m_animated and m_animationBox are shared by
' both paths, and m_initialized forces the first update pass to run in full.
Imports Microsoft.VisualBasic.Strings
Imports CALROZO.ModGlobal
Imports System.Threading.Thread
Imports AlphaImaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Public Class CSymbolAnimation
    Inherits CSteuerelement

    Public Event OnSymbolAnimation(ByVal sender As CSymbolAnimation)

    ''' <summary>
    ''' When True, both the browser child and the drawn symbol are inset by 2 pixels on each side,
    ''' so the 3D border stays visible.
    ''' </summary>
    Private m_3DDarstellung As Boolean
    ''' <summary>
    ''' Declared with upper bound 7, giving eight slots. OnPaint draws an entry only if it is a
    ''' Bitmap or an AlphaImaging.IImage; any other type is skipped.
    ''' </summary>
    Private m_Symbole(7) As Object
    ''' <summary>
    ''' One path per state, indexed like Symbole; a non-empty entry for the current state switches
    ''' the control into browser mode.
    ''' </summary>
    Private m_animations(7) As string
    ''' <summary>
    ''' The last read min and max values, reused as the X and Y pixel offsets added to
    ''' Ausgangsposition.
    ''' </summary>
    Private m_MinWert As Int16
    Private m_MaxWert As Int16

    ' Formatierung
    Private m_MinGW As Int16    ' min. Graphikverschiebung   GrafikWertElement
    ''' <summary>
    ''' Pixel amounts added to the width and height of Ausgangsgröße, as read from the MinGW and
    ''' MaxGW addresses.
    ''' </summary>
    Private m_MaxGW As Int16    ' max. Graphikverschiebung   GrafikWertElement
    Private m_MinGWAdr As PVADR ' MinGrafikwertAdresse im HA
    Private m_MaxGWAdr As PVADR ' MaxGrafikwertAdresse im HA
    ''' <summary>
    ''' Off-screen buffer kept across paints; it is recreated whenever its size no longer matches
    ''' the control, and it is disposed in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap
    Private m_bmpParent As Bitmap

    Private ticks As Long
    Private m_Location As Point
    Private m_Size As Size
    Private m_animated As Boolean
    Private m_animationBox As Control
    Private m_ABitmap As Bitmap
    ''' <summary>
    ''' Stays False until the first full Aktualisieren pass, so that pass evaluates the symbol or
    ''' animation state even if the values look unchanged.
    ''' </summary>
    Dim m_initialized As Boolean

    ''' <summary>
    ''' Base size; Aktualisieren adds m_MinGW and m_MaxGW to it, so set it before the first update.
    ''' </summary>
    Public Property Ausgangsgröße() As Size
        Get
            Return m_Size
        End Get
        Set(ByVal value As Size)
            m_Size = value

            Me.Size = m_Size

        End Set
    End Property

    ''' <summary>
    ''' Base position; Aktualisieren adds the scroll position and the min and max values to it.
    ''' </summary>
    Public Property Ausgangsposition() As Point
        Get
            Return m_Location
        End Get
        Set(ByVal value As Point)
            m_Location = value

            Me.Location = m_Location

        End Set
    End Property

    Public Property MinGWAdresse() As PVADR
        Get
            MinGWAdresse = m_MinGWAdr
        End Get
        Set(ByVal Value As PVADR)
            m_MinGWAdr = Value
        End Set
    End Property

    Public Property MaxGWAdresse() As PVADR
        Get
            MaxGWAdresse = m_MaxGWAdr
        End Get
        Set(ByVal Value As PVADR)
            m_MaxGWAdr = Value
        End Set
    End Property

    Public Property Symbole() As Object()
        Get
            Return m_Symbole
        End Get
        Set(ByVal Value As Object())
            m_Symbole = Value
        End Set
    End Property

    Public Property Animations() As string()
        Get
            Return m_animations
        End Get
        Set(ByVal Value As string())
            m_animations = Value
        End Set
    End Property

    ''' <summary>
    ''' The browser inset is read only when initAnimationBox creates the browser, so toggling this
    ''' later does not move an existing browser child.
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Get
            Darstellung_3D = m_3DDarstellung
        End Get

        Set(ByVal Wert As Boolean)
            m_3DDarstellung = Wert
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Forwards to Projekt.AktuelleSprache, which is a project-wide setting rather than a
    ''' per-control one.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Sprache = Projekt.AktuelleSprache
        End Get

        Set(ByVal Wert As Integer)
            Projekt.AktuelleSprache = Wert
        End Set
    End Property

    ''' <summary>
    ''' Polls five process addresses and acts only on changes, or on the first call; any exception
    ''' is swallowed, so a failed read leaves the previous state in place.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            If ValueIsInvalid_Changed Then
                Invalidate()
            End If
            Dim l_neuzeichnen As Boolean
            Dim l_newMaxGW, l_newMinGW As System.Int16
            Dim l_newPVWert As System.Int16
            Dim l_newMaxWert, l_newMinWert As System.Int16
            Dim index As Integer

            l_newPVWert = LesePVA(PVADResse)

            l_newMaxWert = LesePVA(MaxAdresse)
            l_newMinWert = LesePVA(MinAdresse)

            l_newMinGW = LesePVA(MinGWAdresse)
            l_newMaxGW = LesePVA(MaxGWAdresse)

            ' True if any of the five values differs from what was stored on the previous pass.
            l_neuzeichnen = l_newPVWert <> Me.PVWert _
            Or l_newMaxWert <> Me.m_MaxWert _
            Or l_newMinWert <> Me.m_MinWert _
            Or l_newPVWert <> Me.PVWert _
            Or l_newMinGW <> Me.m_MinGW _
            Or l_newMaxGW <> Me.m_MaxGW

            If l_neuzeichnen Or Not m_initialized Then


                If (l_newMaxWert <> Me.m_MaxWert) Or (l_newMinWert <> Me.m_MinWert) Then

                    Me.m_MinWert = l_newMinWert
                    Me.m_MaxWert = l_newMaxWert
                    Dim pt As Drawing.Point = fr.AutoScrollPosition
                    ' Example: AutoScrollPosition (0,-40), Ausgangsposition (100,50), MinWert 10
                    ' and MaxWert 5 give the location (110,15); the scroll position is negative
                    ' when scrolled down.
                    Me.Location = New Point(pt.X + Me.Ausgangsposition.X + Me.m_MinWert, pt.Y + Me.Ausgangsposition.Y + Me.m_MaxWert)

                    If m_animated Then
                    End If
                End If
                If (l_newMinGW <> Me.m_MinGW) Or (l_newMaxGW <> Me.m_MaxGW) Then

                    Me.m_MinGW = l_newMinGW
                    Me.m_MaxGW = l_newMaxGW
                    
                    ' Example: an Ausgangsgröße of 40x30 with MinGW 10 and MaxGW 0 gives a size of
                    ' 50x30.
                    Size = New Drawing.Size(Me.Ausgangsgröße.Width + Me.m_MinGW, Me.Ausgangsgröße.Height + Me.m_MaxGW)
                    ' The buffer is rebuilt here only when an offset is positive; otherwise
                    ' OnPaint's ClientSize check recreates it on the next paint.
                    If Me.m_MinGW > 0 Or Me.m_MaxGW > 0 Then
                        If m_bmpOff IsNot Nothing Then m_bmpOff.Dispose()
                        m_bmpOff = New Drawing.Bitmap(Me.Size.Width, Me.Size.Height, PixelFormat.Format32bppRgb)
                    End If
                    
                    If m_animated Then
                    End If
                End If
                If (Me.PVWert <> l_newPVWert) Or Not m_initialized Then
                    ' Clamps the index to 0..7, e.g. -3 gives 0 and 12 gives 7; Animations holds
                    ' eight entries, one per state.
                    index = l_newPVWert
                    If index < 0 Then
                        index = 0
                    ElseIf index > 7 Then
                        index = 7
                    End If
                    ' The browser is created once, the first time a state needs it, and is reused
                    ' for later states by loading a new page.
                    If Not m_animations(index) Is Nothing AndAlso m_animations(index) <> String.Empty Then
                        m_animated = True
                        If m_animationBox Is Nothing Then
                            initAnimationBox()
                        End If
                        SetAnimation(m_animations(index))
                    Else
                        m_animated = False
                        ' Removing and disposing the browser lets OnPaint's static branch draw the
                        ' symbol again over the whole client area.
                        If Not m_animationBox Is Nothing Then
                            Me.Controls.Remove(m_animationBox)
                            m_animationBox.Dispose()
                            m_animationBox = Nothing
                        End If
                    End If
                End If
                ' The new state is stored before the layer check below, so a skipped Invalidate
                ' does not cause the change to be detected again.
                m_initialized = True
                Me.PVWert = l_newPVWert

                If BinAmLayerAktualisieren Then Exit Sub
                Invalidate()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Example: a 60x40 control with 3D display gets a 56x36 browser at (2,2). The anchors on all
    ''' four sides make the browser follow later resizes made by Aktualisieren.
    ''' </summary>
    Private Sub initAnimationBox()
        Try
            Dim L As Integer
            Dim T As Integer
            Dim W As Integer
            Dim H As Integer
            If Me.m_3DDarstellung Then
                L = 2
                T = 2
                W = Me.Width - 4
                H = Me.Height - 4
            Else
                L = 0
                T = 0
                W = Me.Width
                H = Me.Height
            End If
            m_animationBox = New WebBrowser
            With CType(m_animationBox, WebBrowser)
                .Left = L
                .Top = T
                .Width = W
                .Height = H
                ' The AnchorStyles members are distinct bit flags, so adding them gives the same
                ' value as combining them with Or.
                .Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
            End With
            Me.Controls.Add(m_animationBox)


        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetAnimation(ByVal animationPath As string)
        Try
            If Not animationPath Is Nothing AndAlso animationPath <> string.Empty Then
                If Not m_animationBox Is Nothing AndAlso TypeOf m_animationBox Is WebBrowser Then
                    Dim w As WebBrowser = CType(m_animationBox, WebBrowser)

                    w.DocumentText = "<html> <div style='height:90%; width:90%'> <img src='" & _
                    New Uri(animationPath).ToString() & "' alt='nee' style='width:100%; height:100%' /> </div> </html>"
                End If
            End If
            
        Catch ex As Exception
            
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' In animated mode the browser child covers the interior, so only the border is painted,
        ' directly onto e.Graphics.
        If m_animated Then 'generated pictures/animations should look 3 dimensional - they can't fit into a listBox image...
            If m_3DDarstellung Then

                If Eingabefeld Then
                    Draw3DBorder(Me, e.Graphics,el.EinhalbeWoelbung)
                Else
                    Draw3DBorder(Me, e.Graphics, el.HalbeWoelbung)
                End If
            End If

        Else
            ' Static locals in an instance method are kept per control instance. bBreak flips on
            ' every failure, so repeated errors alternate between a yellow and a red fill.
            Static bBreak As Boolean
            Dim L, T As Integer
            Dim l_neuZeichnen As Boolean
            Dim index As Integer

            Try

                ' Guards against the method re-entering while a paint is still running; every exit
                ' path below resets it to False.
                Static l_Rekursion As Boolean = False

                If l_Rekursion Then Exit Sub
                l_Rekursion = True
                Dim l_OffScr As Graphics = Nothing
                Try
                    ' Größenveränderung
                    If Clear_Active Then
                        l_Rekursion = False
                        Exit Sub
                    End If
                    If (Not m_Aktualisieren) Then
                        l_Rekursion = False
                        Exit Sub
                    End If
                    If Not glb_FeldÄnderung_durchScripte = Nothing Then
                        l_Rekursion = False
                        Exit Sub
                    End If

                    l_neuZeichnen = False

                    'note: l_Left, l_Top...: used to preserve the old location of the object
                    Static l_Left As Integer = Me.Left
                    Static l_Top As Integer = Me.Top
                    Static l_Width As Integer = Me.Width
                    Static l_Height As Integer = Me.Height

                    If l_Left <> Me.Left Then
                        l_Left = Me.Left
                        l_neuZeichnen = True
                    End If
                    If l_Top <> Me.Top Then
                        l_Top = Me.Top
                        l_neuZeichnen = True
                    End If
                    If l_Width <> Me.Width Then
                        l_Width = Me.Width
                        l_neuZeichnen = True
                    End If
                    If l_Height <> Me.Height Then
                        l_Height = Me.Height
                        l_neuZeichnen = True
                    End If
                    ' The first buffer is sized to the whole control; later paints compare it
                    ' against ClientSize and rebuild it on a mismatch, which also forces a redraw.
                    If m_bmpOff Is Nothing Then
                        m_bmpOff = New Bitmap(Me.Width, Me.Height, PixelFormat.Format32bppRgb)
                    Else

                        If m_bmpOff.Width <> Me.ClientSize.Width Or m_bmpOff.Height <> Me.ClientSize.Height Then
                            m_bmpOff.Dispose()
                            m_bmpOff = Nothing
                            Try
                                m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, PixelFormat.Format32bppRgb)
                            Catch ex As Exception
                            End Try
                            l_neuZeichnen = True
                        End If
                    End If
                    l_OffScr = Drawing.Graphics.FromImage(m_bmpOff)

                    ' Parent Form Aktualisiert Backgroung im Herkunftsfeld
                    If Me.Transparent Then
                        ' The transparent background is fetched again only after a move, a resize
                        ' or a buffer rebuild, because it depends on where the control sits.
                        If l_neuZeichnen Then
                            Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                        End If
                    End If

                    L = 0
                    T = 0

                    If Not Me.NurAlsProtokollFeld Then

                        If (Projekt.FensterModus AndAlso CType(Me.Parent, frmRuntime) IsNot Nothing AndAlso CType(Me.Parent, frmRuntime).AutoScroll) Then
                            L = CType(Me.Parent, frmRuntime).AutoScrollPosition.X
                            T = CType(Me.Parent, frmRuntime).AutoScrollPosition.Y
                        End If
                    End If

                    ' Fläche mit Hintergrundbild überzeichnen
                    If Me.Hintergrundbild IsNot Nothing Then
                        ' The source rectangle is the control's bounds in parent coordinates, so
                        ' the background image is sampled at the area the control covers.
                        l_OffScr.DrawImage(Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                    End If

                    index = IndexSetzen(m_Symbole)
                    If Not Me.Symbole(index) Is Nothing Then

                        Dim size As Integer = 0

                        ' size is the inset in pixels on each side, leaving room for the 3D border
                        ' drawn afterwards.
                        If Me.m_3DDarstellung Then
                            size = 2
                        End If

                        Select Case True
                            Case TypeOf Me.Symbole(index) Is Bitmap
                                Dim attr As New ImageAttributes
                                Dim img As Bitmap = CType(Symbole(index), Bitmap)


                                If Not BitmapHasAlpha(img) Then
                                    Try
                                        If Me.Transparent Then
                                            If Not Me.Hintergrundbild Is Nothing Then
                                                l_OffScr.DrawImage(Me.Hintergrundbild, ClientRectangle, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
                                            End If

                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                                Try
                                    ' The whole image is stretched into the inset rectangle; for a
                                    ' 60x40 control with 3D display the target is (2,2,56,36).
                                    l_OffScr.DrawImage(img, New Rectangle(size, size, Me.Width - 2 * size, Me.Height - 2 * size), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
                                Catch ex As Exception
                                End Try
                                img = Nothing
                            Case TypeOf Me.Symbole(index) Is AlphaImaging.IImage
                                ' While the HDC is held the Graphics object cannot be drawn on, so
                                ' ReleaseHdc must run before the border and overlays are drawn.
                                Dim l_OffScrHDC As IntPtr = l_OffScr.GetHdc()
                                Dim r As New Rectangle(size, size, Me.Width - size, Me.Height - size)
                                With (CType(Me.Symbole(index), AlphaImaging.IImage))
                                    .Draw(l_OffScrHDC, r, Nothing)
                                End With
                                l_OffScr.ReleaseHdc(l_OffScrHDC)
                        End Select
                    End If


                    ' Drawn after the symbol so the border sits on top of it.
                    If m_3DDarstellung Then
                        If Eingabefeld Then
                            Draw3DBorder(Me, l_OffScr, el.EinhalbeWoelbung)
                        Else
                            Draw3DBorder(Me, l_OffScr, el.HalbeWoelbung)
                        End If
                    End If


                    ' The inactive overlay and the invalid-value overlay are drawn last, so they
                    ' cover both the symbol and the border.
                    If Me.StatusAdresse.BitAnzahl > 0 Then DrawInactive(l_OffScr)

                    If ValueIsInvalid() Then DrawInvalidOnlineValue(l_OffScr, Me.Width, Me.Height, Me.ForeColor)

                    Try
                        ' Copying the finished buffer in a single call, together with the empty
                        ' OnPaintBackground, keeps partial frames from showing.
                        e.Graphics.DrawImage(m_bmpOff, 0, 0)
                    Catch

                    End Try
                    l_Rekursion = False

                Catch ex As Exception

                    Dim s As String = ex.ToString
                    s = s
                    ' Error display: the whole control is filled and the field number and symbol
                    ' index are written at the top left.
                    If Not bBreak Then
                        Using l_Brush As New SolidBrush(Color.Yellow)
                            e.Graphics.FillRectangle(l_Brush, ClientRectangle)
                        End Using
                    Else
                        Using l_Brush As New SolidBrush(Color.Red)
                            e.Graphics.FillRectangle(l_Brush, ClientRectangle)
                        End Using
                    End If
                    Dim message As String = ""

                    message = Feldnummer.ToString & ":" & index.ToString


                    Using l_Font As New Font("Time New Roman", 8, FontStyle.Bold), l_Brush As New SolidBrush(Color.Black)
                        e.Graphics.DrawString(message, l_Font, l_Brush, 0, 0)
                    End Using
                    bBreak = Not bBreak
                    fr.ResumeLayout()

                    l_Rekursion = False
                    Exit Sub
                Finally
                    ' Only the Graphics wrapper is disposed here; the buffer itself is kept for
                    ' the next paint.
                    If l_OffScr IsNot Nothing Then l_OffScr.Dispose()
                End Try
            Catch ex As Exception
                Dim s As String = ex.ToString
                s = s
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Left empty so the background is not erased before painting; OnPaint covers every pixel from
    ''' the buffer.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Releases the buffer and the browser child before the base class disposes the control.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Bitmap löschen
        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        If (Not m_ABitmap Is Nothing) Then
            m_ABitmap = Nothing
        End If
        If Not m_animationBox Is Nothing Then m_animationBox.Dispose()

        DeleteRegion(Me, RGN)

        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if it is attached with AddHandler.
    ''' </summary>
    Private Sub CSymbolAnimation_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)
    End Sub

End Class
