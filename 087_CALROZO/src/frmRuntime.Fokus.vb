' Handles painting, mouse input, focus, idle monitoring and picture switching for the runtime
' form. OnPaint builds each frame in the off-screen bitmap m_bmpOff (background colour, background
' image, optional border, optional selection frame) and then copies it to the screen in one call,
' while OnPaintBackground stays empty. The mouse handlers grow the rubber-band rectangle
' GLB_GroupFieldsSimpleRect while the step counter GLB_GroupFieldsSimpleRect_Schrittkette is 1,
' and MouseUp moves the counter to 2 and marks the input controls the rectangle touches;
' RectangleGroupOff clears those marks. Mouse moves stamp lastActivity, which p_GetIdleTime turns
' into an idle span that ActivityTimer_Tick compares with the project's idle-picture settings.
' BildWechselVorbereiten either opens a picture-in-picture child form or records a requested
' picture change, and OnClosing undoes the child-form state.
Imports CALROZO.FB_Interfaces
Imports CALROZO.FB_Interfaces.LogInterface
Imports System.Drawing.Imaging
Imports CALROZO.FB_Interfaces.ProjektInterface
Imports System.Threading.Thread
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

#Region "Variables"

#Region "KeyFocus"

#End Region

#End Region

    ''' <summary>
    ''' Bundles a background Bitmap, a byte array, an index and a Hashtable into one value.
    ''' </summary>
    Private Structure stcBildInfo
        Dim Hintergrundbild As Bitmap
        Dim Felddatei As Byte()
        Dim Index As Integer
        Dim Steuerelemente As Hashtable
    End Structure


    ''' <summary>
    ''' All drawing goes into m_bmpOff, and a single DrawImage copies it to the screen, so the
    ''' visible form never shows a half-built frame. The order matters: size the buffer, fill the
    ''' background, draw the image, the border and the selection frame, then copy. Drawing the frame
    ''' before the image would let the image cover it.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Consumes the GlbFormFarbschalterGeändert flag: any paint resets it to False.
        If Not GlbFormFarbschalterGeändert Then
        Else
            GlbFormFarbschalterGeändert = False
        End If

        If Projekt.FensterModus Then
        Else

        End If

        ' Stays Nothing unless the background image or the selection frame needs a Graphics on
        ' m_bmpOff, and it is disposed after the screen copy.
        Dim BitmapGraphics As Graphics = Nothing

        ' The buffer is created lazily on the first paint at m_FormSize. Its first fill uses the
        ' colour of the background image's pixel (0,0) and extends 2 pixels past the client area,
        ' so no unfilled edge remains.
        If m_bmpOff Is Nothing Then
            m_bmpOff = New Bitmap(m_FormSize.Width, m_FormSize.Height, PixelFormat.Format32bppRgb)
            If m_Hintergrundbild IsNot Nothing Then
                Dim g As Graphics = Nothing
                g = Graphics.FromImage(m_bmpOff)
                Using br As New SolidBrush((m_Hintergrundbild.GetPixel(0, 0)))
                    g.FillRectangle(br, 0, 0, Me.ClientRectangle.Width + 2, Me.ClientRectangle.Height + 2)
                End Using
                g.Dispose()
            End If
        Else
            ' Rebuilds the buffer when its size no longer matches m_FormSize, e.g. a buffer of
            ' 800x600 with m_FormSize at 1024x768. A zero dimension is replaced first, so 0x0
            ' becomes 320x240, because Bitmap rejects a zero width or height.
            If Not m_bmpOff.Width = m_FormSize.Width Or Not m_bmpOff.Height = m_FormSize.Height Then
                If (m_FormSize.Width = 0) Then
                    m_FormSize.Width = 320
                End If
                If (m_FormSize.Height = 0) Then
                    m_FormSize.Height = 240
                End If
                ' The old bitmap is disposed before it is replaced, so its GDI memory is freed now
                ' and not left to the finalizer.
                m_bmpOff.Dispose()
                m_bmpOff = New Bitmap(m_FormSize.Width, m_FormSize.Height, PixelFormat.Format32bppRgb)
                If m_Hintergrundbild IsNot Nothing Then
                    Dim g As Graphics = Nothing
                    g = Graphics.FromImage(m_bmpOff)
                    Using br As New SolidBrush((m_Hintergrundbild.GetPixel(0, 0)))
                        g.FillRectangle(br, 0, 0, Me.ClientRectangle.Width + 2, Me.ClientRectangle.Height + 2)
                    End Using
                    g.Dispose()
                End If
            End If
        End If
        If m_Hintergrundbild IsNot Nothing Then

            BitmapGraphics = Graphics.FromImage(m_bmpOff)

            ' On Windows CE and in window mode no padding is drawn. In full-screen mode, any strip
            ' of the form that the background image does not cover is filled with the image's
            ' corner colour.
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Else
                If Projekt.FensterModus = False Then
                    ' Example: a 640-wide image on an 800-wide form fills a strip that starts at
                    ' x=640 and is 160 wide.
                    If m_Hintergrundbild.Width < Me.Width Then
                        Using br As New SolidBrush((m_Hintergrundbild.GetPixel(0, 0)))
                            BitmapGraphics.FillRectangle(br, m_Hintergrundbild.Width, 0, Me.Width - m_Hintergrundbild.Width, Me.Height + 2)
                        End Using
                    End If
                    If m_Hintergrundbild.Height < Me.Height Then
                        Using br As New SolidBrush((m_Hintergrundbild.GetPixel(0, 0)))
                            BitmapGraphics.FillRectangle(br, 0, m_Hintergrundbild.Height, Me.Width + 2, Me.Height - m_Hintergrundbild.Height + 2)
                        End Using
                    End If
                    ' EinmalHintergrundFüllen makes the whole-form fill happen only on the first
                    ' such paint. Later paints rely on the buffer keeping that fill and only
                    ' redraw the image on top of it.
                    If Not EinmalHintergrundFüllen Then
                        Using br As New SolidBrush((m_Hintergrundbild.GetPixel(0, 0)))
                            BitmapGraphics.FillRectangle(br, 0, 0, Me.Width + 2, Me.Height + 2)
                        End Using
                        EinmalHintergrundFüllen = True
                    End If
                Else
                End If
            End If
            Try

                ' Copies the image 1:1 in pixels into the top-left corner. Source and destination
                ' rectangles are the same size, so nothing is scaled. An exception from DrawImage
                ' is caught and ignored, and painting goes on with the frame and the screen copy.
                BitmapGraphics.DrawImage(m_Hintergrundbild, New Rectangle(0, 0, m_Hintergrundbild.Width, m_Hintergrundbild.Height), New Rectangle(0, 0, m_Hintergrundbild.Width, m_Hintergrundbild.Height), GraphicsUnit.Pixel)

            Catch
            Finally
            End Try

            ' m_bBildFormat adds a one-pixel black border. The -1 keeps the right and bottom edges
            ' inside the bitmap, because DrawRectangle covers width+1 pixels.
            If m_bBildFormat Then
                Dim wp As Pen = New Pen(Color.Black)

                BitmapGraphics.DrawRectangle(wp, 0, 0, m_bmpOff.Width - 1, m_bmpOff.Height - 1)
                wp.Dispose()
            End If

        End If

        ' Draws on BitmapGraphics, which is created here when no m_Hintergrundbild assigned it. A zero
        ' width or height means no rectangle is shown.
        If GLB_GroupFieldsSimple Then
            ' The frame is three nested outlines: red outside, then yellow, then blue, each one
            ' pixel further in.
            If GLB_GroupFieldsSimpleRect.Width <> 0 Then
                If GLB_GroupFieldsSimpleRect.Height <> 0 Then
                    Dim pStatusleisteAus As Drawing.Pen = New Pen(Drawing.Color.Red)
                    Dim pStatusleisteAus1 As Drawing.Pen = New Pen(Drawing.Color.Yellow)
                    Dim pStatusleisteAus2 As Drawing.Pen = New Pen(Drawing.Color.Blue)
                    Dim r As Drawing.Rectangle = Nothing
                    r.X = GLB_GroupFieldsSimpleRect.X
                    ' The stored rectangle is drawn shifted up by m_statusLeisteOffset.
                    r.Y = GLB_GroupFieldsSimpleRect.Y - m_statusLeisteOffset
                    r.Width = GLB_GroupFieldsSimpleRect.Width
                    r.Height = GLB_GroupFieldsSimpleRect.Height
                    ' During a drag the width or height can be negative, when the pointer is left
                    ' of or above the anchor, and this flips it to a positive size. Example: X=100
                    ' with Width=-50 becomes X=50 with Width=50, covering 50 to 100.
                    ' GLB_GroupFieldsSimpleRect itself is not changed.
                    If r.Width < 0 Then
                        r.Width = r.Width * -1
                        r.X = r.X - r.Width
                    End If
                    If r.Height < 0 Then
                        r.Height = r.Height * -1
                        r.Y = r.Y - r.Height
                    End If

                    If BitmapGraphics Is Nothing Then
                        BitmapGraphics = Graphics.FromImage(m_bmpOff)
                    End If
                    BitmapGraphics.DrawRectangle(pStatusleisteAus, r)

                    ' Each inner outline moves 1 pixel right and down and shrinks by 2. A 60x40
                    ' frame gives inner frames of 58x38 and 56x36.
                    r.X += 1
                    r.Y += 1
                    r.Width -= 2
                    r.Height -= 2
                    BitmapGraphics.DrawRectangle(pStatusleisteAus1, r)
                    r.X += 1
                    r.Y += 1
                    r.Width -= 2
                    r.Height -= 2
                    BitmapGraphics.DrawRectangle(pStatusleisteAus2, r)
                    pStatusleisteAus.Dispose()
                    pStatusleisteAus1.Dispose()
                    pStatusleisteAus2.Dispose()
                End If
            End If
        End If

        ' Only this call touches the screen; everything above was drawn into m_bmpOff.
        e.Graphics.DrawImage(m_bmpOff, 0, 0)
        If BitmapGraphics IsNot Nothing Then
            BitmapGraphics.Dispose()
        End If


        ' Unless the input frame is hidden, calls EingabeFeldGeändert, which brings OldEingabeFeld
        ' up to date with m_iAktuellesFeld.
        If Not EingabeRahmenUnsichtbar Then
            If EingabeFeldGeändert() Then
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reports whether the current input field differs from the last one seen, and records the
    ''' current one. An index of -1 means no field is selected; it is turned into 0 and counted as a
    ''' change. Example: with OldEingabeFeld 3 and m_iAktuellesFeld 5 it returns True and stores 5,
    ''' and a second call with no change returns False.
    ''' </summary>
    Public Function EingabeFeldGeändert() As Boolean
        If m_iAktuellesFeld = -1 Then
            m_iAktuellesFeld = 0
            OldEingabeFeld = m_iAktuellesFeld
            Return True
        Else
            If OldEingabeFeld <> m_iAktuellesFeld Then
                OldEingabeFeld = m_iAktuellesFeld
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Left empty so Windows Forms does not erase the background before OnPaint. OnPaint covers the
    ''' whole area from m_bmpOff, and skipping the erase avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Each move refreshes lastActivity, which resets the idle time read by p_GetIdleTime, and
    ''' stores the pointer position in glbMouseX and glbMouseY.
    ''' </summary>
    Private Sub frmRuntime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        lastActivity = DateTime.Now
        glbMouseX = e.X
        glbMouseY = e.Y
        ' Rectangle - Group
        If GLB_GroupFieldsSimple Then

            ' e.Button converted to Boolean is True when any button is pressed. While the group
            ' step is 1, the rectangle's size follows the pointer from its fixed Left/Top anchor
            ' and can go negative; OnPaint turns it positive for drawing. The FieldMove and
            ' TouchHandled flags each absorb one move event and are cleared when they do.
            If e.Button Then

                If GLB_GroupFieldsSimpleRect_FieldMove Then
                    GLB_GroupFieldsSimpleRect_FieldMove = False
                Else
                    If GLB_GroupFieldsSimpleRect_Schrittkette = 1 Then
                        If GLB_GroupFields_TouchHandled_MouseMove Then
                            GLB_GroupFields_TouchHandled_MouseMove = False
                        Else
                            GLB_GroupFieldsSimpleRect.Width = e.X - GLB_GroupFieldsSimpleRect.Left
                            GLB_GroupFieldsSimpleRect.Height = e.Y - GLB_GroupFieldsSimpleRect.Top
                            Me.Invalidate()
                        End If
                    End If
                End If
            End If
        End If
        ' Buttons are stored as distinct bit values (left 1, right 2, middle 4), so they can be
        ' combined without clashing. A move with no button pressed clears all three.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 1
        Else
            glbMouseBL = 0
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 2
        Else
            glbMouseBR = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 4
        Else
            glbMouseBM = 0
        End If

        ' Any move releases a held m_Taster by calling TasterOff and dropping the reference.
        If m_Taster IsNot Nothing Then
            m_Taster.TasterOff()
            m_Taster = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Only a picture-in-picture form (m_bBildImBild) hands control back. It re-enables the parent
    ''' form and the parent's key timer, which BildWechselVorbereiten disabled, restores the
    ''' parent's picture number and frees its own bitmaps. Any exception is swallowed, but the
    ''' Finally block still stops the timers when the close is not cancelled.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            If m_bBildImBild Then
                fr = m_ParentForm
                fr.KeyStateTimer.Enabled = True
                fr.Enabled = True
                ' Zurück zum Hauptbild
                If OldBildInBild Then
                    OldBildInBild = False
                End If
                ' The old picture index is written back only when the picture-number variable has
                ' bits configured and a previous index exists. Example: glbBildIndexAlt 4 sets
                ' m_iBildIndex and AktuellBildnr to 4 and writes 4 through SchreibePV16.
                If Projekt.BildNr_PV.BitAnzahl > 0 And glbBildIndexAlt > 0 Then
                    m_iBildIndex = glbBildIndexAlt
                    Projekt.AktuellBildnr = m_iBildIndex
                    SchreibePV16(m_iBildIndex, Projekt.BildNr_PV, -1)
                End If
                BildVDFListe.Clear()
                ' Each resource is disposed and set to Nothing, so a later OnPaint creates a new
                ' m_bmpOff instead of using a disposed one.
                If m_Hintergrundbild IsNot Nothing Then
                    m_Hintergrundbild.Dispose()
                    m_Hintergrundbild = Nothing
                End If
                If m_Graphics IsNot Nothing Then
                    m_Graphics.Dispose()
                    m_Graphics = Nothing
                End If
                If m_bmpOff IsNot Nothing Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                End If

            End If

        Catch
        Finally
            ' Timers are shut down only when no handler cancelled the close; ActivityTimer is also
            ' disposed and cleared.
            If Not e.Cancel Then
                If KeyStateTimer IsNot Nothing Then
                    KeyStateTimer.Enabled = False
                End If
                If ActivityTimer IsNot Nothing Then
                    ActivityTimer.Enabled = False
                    ActivityTimer.Dispose()
                    ActivityTimer = Nothing
                End If

            End If
        End Try
    End Sub


    ''' <summary>
    ''' KeyStateTimer runs only while the form is active or focused: Activated and GotFocus start
    ''' it, and Deactivate and LostFocus stop it.
    ''' </summary>
    Private Sub frmRuntime_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not KeyStateTimer.Enabled Then
            KeyStateTimer.Enabled = True
        End If
    End Sub

    Private Sub frmRuntime_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If Not KeyStateTimer.Enabled Then
            KeyStateTimer.Enabled = True
        End If
    End Sub

    Private Sub frmRuntime_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        KeyStateTimer.Enabled = False
    End Sub

    Private Sub frmRuntime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        KeyStateTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Clears the rectangle-selection mark on every groupable control and repaints only the
    ''' controls whose mark actually changed. A control is groupable when it is an input field
    ''' (Eingabefeld) and FieldgroupableBlocked is False; a CTaster needs only the second condition.
    ''' Controls of types not listed here are not touched.
    ''' </summary>
    Public Sub RectangleGroupOff()
        For Each ctrl As Windows.Forms.Control In Controls
            If TypeOf ctrl Is CSteuerelement Then
                Dim bGroupableField As Boolean = False
                ' Select Case True runs the first Case whose TypeOf test holds, so a control that
                ' matches several types is judged by the first one listed.
                Select Case True
                    Case TypeOf ctrl Is CDezimal
                        If CType(ctrl, CDezimal).Eingabefeld Then
                            If CType(ctrl, CDezimal).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                    Case TypeOf ctrl Is CAnalogbalken
                        If CType(ctrl, CAnalogbalken).Eingabefeld Then
                            If CType(ctrl, CAnalogbalken).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                    Case TypeOf ctrl Is CSchalter
                        If CType(ctrl, CSchalter).Eingabefeld Then
                            If CType(ctrl, CSchalter).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                    Case TypeOf ctrl Is CTaster
                        If CType(ctrl, CTaster).FieldgroupableBlocked = False Then
                            bGroupableField = True
                        End If
                    Case TypeOf ctrl Is CZeit
                        If CType(ctrl, CZeit).Eingabefeld Then
                            If CType(ctrl, CZeit).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                    Case TypeOf ctrl Is CDatum
                        If CType(ctrl, CDatum).Eingabefeld Then
                            If CType(ctrl, CDatum).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                    Case TypeOf ctrl Is cBitschalter
                        If CType(ctrl, cBitschalter).Eingabefeld Then
                            If CType(ctrl, cBitschalter).FieldgroupableBlocked = False Then
                                bGroupableField = True
                            End If
                        End If
                End Select
                If bGroupableField Then
                    If CType(ctrl, CSteuerelement).GroupMode_Rectangle Then
                        CType(ctrl, CSteuerelement).GroupMode_Rectangle = False
                        CType(ctrl, CSteuerelement).Invalidate()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finishes a drag. The step counter moves from 1 to 2, the rectangle is made positive, each
    ''' groupable control that overlaps it is marked, and every other groupable control is unmarked.
    ''' FieldUp absorbs one release without any of this.
    ''' </summary>
    Private Sub frmRuntime_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        glbMouseX = e.X
        glbMouseY = e.Y
        If GLB_GroupFieldsSimple Then
            If GLB_GroupFieldsSimpleRect_FieldUp Then
                GLB_GroupFieldsSimpleRect_FieldUp = False
            Else
                If GLB_GroupFieldsSimpleRect_Schrittkette = 1 Then
                    GLB_GroupFieldsSimpleRect_Schrittkette = 2
                    Dim lf As Boolean = False
                    ' Normalizes using the release point. Example: an anchor at X=100 released at
                    ' X=40 gives X=40 and Width=60; released at X=130 it gives Width=30.
                    If e.X < GLB_GroupFieldsSimpleRect.Left Then
                        Dim l As Integer = GLB_GroupFieldsSimpleRect.X
                        GLB_GroupFieldsSimpleRect.X = e.X
                        GLB_GroupFieldsSimpleRect.Width = l - e.X
                    Else
                        GLB_GroupFieldsSimpleRect.Width = e.X - GLB_GroupFieldsSimpleRect.Left
                    End If
                    If e.Y < GLB_GroupFieldsSimpleRect.Top Then
                        Dim l As Integer = GLB_GroupFieldsSimpleRect.Y
                        GLB_GroupFieldsSimpleRect.Y = e.Y
                        GLB_GroupFieldsSimpleRect.Height = l - e.Y
                    Else
                        GLB_GroupFieldsSimpleRect.Height = e.Y - GLB_GroupFieldsSimpleRect.Top
                    End If

                    For Each ctrl As Windows.Forms.Control In Controls
                        If TypeOf ctrl Is CSteuerelement Then
                            Dim bGroupableField As Boolean = False
                            Select Case True
                                Case TypeOf ctrl Is CDezimal
                                    If CType(ctrl, CDezimal).Eingabefeld Then
                                        If CType(ctrl, CDezimal).FieldgroupableBlocked = False Then
                                            bGroupableField = True
                                        End If
                                    End If
                                Case TypeOf ctrl Is CAnalogbalken
                                    If CType(ctrl, CAnalogbalken).Eingabefeld Then
                                        If CType(ctrl, CAnalogbalken).FieldgroupableBlocked = False Then
                                            bGroupableField = True
                                        End If
                                    End If
                                Case TypeOf ctrl Is CSchalter
                                    ' Unlike in RectangleGroupOff, a CSchalter can be selected
                                    ' here only when its Feldtyp is 1 or 2.
                                    Select Case CType(ctrl, CSteuerelement).Feldtyp
                                        Case 1, 2
                                            If CType(ctrl, CSchalter).Eingabefeld Then
                                                If CType(ctrl, CSchalter).FieldgroupableBlocked = False Then
                                                    bGroupableField = True
                                                End If
                                            End If
                                    End Select
                                Case TypeOf ctrl Is CTaster
                                    If CType(ctrl, CTaster).FieldgroupableBlocked = False Then
                                        bGroupableField = True
                                    End If
                                Case TypeOf ctrl Is CZeit
                                    If CType(ctrl, CZeit).Eingabefeld Then
                                        If CType(ctrl, CZeit).FieldgroupableBlocked = False Then
                                            bGroupableField = True
                                        End If
                                    End If
                                Case TypeOf ctrl Is CDatum
                                    If CType(ctrl, CDatum).Eingabefeld Then
                                        If CType(ctrl, CDatum).FieldgroupableBlocked = False Then
                                            bGroupableField = True
                                        End If
                                    End If
                                Case TypeOf ctrl Is cBitschalter
                                    If CType(ctrl, cBitschalter).Eingabefeld Then
                                        If CType(ctrl, cBitschalter).FieldgroupableBlocked = False Then
                                            bGroupableField = True
                                        End If
                                    End If
                            End Select
                            If bGroupableField Then
                                Dim inner As New Rectangle(CType(ctrl, CSteuerelement).Left, CType(ctrl, CSteuerelement).Top, CType(ctrl, CSteuerelement).Width, CType(ctrl, CSteuerelement).Height)
                                Dim b As Boolean = False
                                Dim d As New Rectangle(CType(ctrl, CSteuerelement).Left, CType(ctrl, CSteuerelement).Top, CType(ctrl, CSteuerelement).Width, CType(ctrl, CSteuerelement).Height)
                                ' Rectangle.Intersect returns Rectangle.Empty when the two
                                ' rectangles do not overlap, and comparing with Nothing tests
                                ' against that empty value.
                                If Drawing.Rectangle.Intersect(d, GLB_GroupFieldsSimpleRect) = Nothing Then
                                Else
                                    b = True
                                End If
                                ' lf records that at least one control was hit.
                                ' GroupMode_Rectangle is set or cleared, and the control
                                ' invalidated, only on a real change, which avoids needless
                                ' repaints.
                                If b Then
                                    lf = True
                                    If CType(ctrl, CSteuerelement).GroupMode_Rectangle = False Then
                                        CType(ctrl, CSteuerelement).GroupMode_Rectangle = True
                                        CType(ctrl, CSteuerelement).Invalidate()
                                    End If
                                Else
                                    If CType(ctrl, CSteuerelement).GroupMode_Rectangle Then
                                        CType(ctrl, CSteuerelement).GroupMode_Rectangle = False
                                        CType(ctrl, CSteuerelement).Invalidate()
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' When no control was hit, the rectangle collapses to zero size at the release
                    ' point, and OnPaint then draws no frame because it checks for zero width and
                    ' height.
                    If Not lf Then
                        GLB_GroupFieldsSimpleRect.X = e.X
                        GLB_GroupFieldsSimpleRect.Y = e.Y
                        GLB_GroupFieldsSimpleRect.Width = 0
                        GLB_GroupFieldsSimpleRect.Height = 0
                        Me.Invalidate()
                    End If
                End If
            End If
        End If
        ' Rectangle - Group
        If e.Button = Windows.Forms.MouseButtons.Left Then
            glbMouseBL = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            glbMouseBR = 0
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            glbMouseBM = 0
        End If
        ' Each released button's state is cleared before SetzeSystemEreignisMaustaste receives the
        ' event.
        SetzeSystemEreignisMaustaste(e)
    End Sub

    ''' <summary>
    ''' Returns the time since lastActivity, in seconds when glb_IdletimerBasis is 1 and in minutes
    ''' otherwise. CInt rounds halves to even: 90 s is 1.5 minutes and gives 2, and 150 s is 2.5
    ''' minutes and also gives 2. Any exception gives 0.
    ''' </summary>
    Public Function p_GetIdleTime() As Integer
        Dim iRet As Integer = 0
        Try

            If glb_IdletimerBasis = 1 Then
                Dim ts As TimeSpan = Date.Now.Subtract(lastActivity)
                iRet = CInt(ts.TotalSeconds)
            Else
                Dim ts As TimeSpan = Date.Now.Subtract(lastActivity)
                iRet = CInt(ts.TotalMinutes)
            End If
        Catch
            iRet = 0
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' ActivityTimer_Tick counts this down, and the idle picture is requested only once it is below
    ''' 1.
    ''' </summary>
    Public Property ActivitySeconds() As Integer
        Get
            Return m_ActivitySeconds
        End Get
        Set(ByVal value As Integer)
            m_ActivitySeconds = value
        End Set
    End Property

    ''' <summary>
    ''' Drives the idle picture. When both idle settings are positive, the idle picture is not
    ''' already shown and the idle time has reached idlePictureTime, each tick first lowers
    ''' ActivitySeconds by one and then requests the switch. The request takes two ticks: the first
    ''' sets glbEingabeDialogeSchliessen, blocks the thread for 1.5 s and returns; the next sets
    ''' glbMenüBildWechsel to the idle picture.
    ''' </summary>
    Private Sub ActivityTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivityTimer.Tick
        Try


            If Me Is Nothing Then Exit Sub


            If Projekt.idlePictureTime > 0 AndAlso Projekt.idlePictureNr > 0 Then
                If Projekt.AktuellBildnr = Projekt.idlePictureNr Then
                Else
                    If p_GetIdleTime() >= Projekt.idlePictureTime Then
                        If ActivitySeconds < 1 Then

                            ' neues Bild aufrufen
                            If Not (glbEingabeDialogeSchliessen) Then
                                glbEingabeDialogeSchliessen = True
                                Sleep(1500)
                                Exit Sub
                            Else
                                glbMenüBildWechsel = Projekt.idlePictureNr
                                glbEingabeDialogeSchliessen = True
                                ' Logging the user out saves UserLoginTime before SaveUserLogin(3,
                                ' 0) and restores it afterwards, so the value survives that call.
                                If glb_UserAbmeldenBeiBildWechselInaktivität Then
                                    Dim oldldt As Integer = BenutzerVerwaltung.UserLoginTime
                                    BenutzerVerwaltung.SaveUserLogin(3, 0)
                                    BenutzerVerwaltung.UserLoginTime = oldldt
                                End If
                            End If

                        Else
                            If ActivitySeconds > 0 Then
                                ActivitySeconds -= 1
                            End If

                        End If
                    End If
                End If
            End If

            ' With GLB_IdleBlocker set, every 60th tick (when the counter passes 59) calls
            ' MoveMouse_Emulation. The Static counter keeps its value across ticks for each form
            ' instance.
            If GLB_IdleBlocker Then
                Static idleCount As Integer = 0
                idleCount += 1
                If idleCount > 59 Then
                    idleCount = 0
                    MoveMouse_Emulation()
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' In window mode the main form, but not a picture-in-picture child, copies its left, top and
    ''' width into glb_DesktopX, glb_DesktopY and glb_DesktopW on each tick.
    ''' </summary>
    Private Sub KeyStateTimer_Tick1(ByVal sender As Object, ByVal e As System.EventArgs) Handles KeyStateTimer.Tick
        If Projekt.FensterModus Then
            If m_bBildImBild Then

            Else
                glb_DesktopX = Me.Left
                glb_DesktopY = Me.Top
                glb_DesktopW = Me.Width
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on the form's thread through Invoke. It takes the error values from the fields that
    ''' OnShowDBError filled, adds them to the shared error list form and shows that form on top if
    ''' it is hidden.
    ''' </summary>
    Private Sub ShowDBError(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim l As frmDBErrorList = Nothing
        Try
            l = frmDBErrorList.GetInstance

            If l IsNot Nothing Then
                l.AddError(_timestamp, _errorNr, _errorSource, _errorMsg)
                If Not l.Visible Then
                    l.Show()
                    l.TopMost = True
                End If
            End If
        Catch
        Finally
            l = Nothing
        End Try

    End Sub

#Region "Signale und Ereignisse von der Datenbank"
#Region "ErrorEvents"
    ''' <summary>
    ''' The values are kept in fields because the EventHandler signature carries none, and then
    ''' Invoke runs ShowDBError synchronously on the form's thread. Exceptions are swallowed,
    ''' including the one Invoke throws when the form has no handle.
    ''' </summary>
    Public Sub OnShowDBError(ByVal timeStamp As DateTime, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)
        Try
            _timestamp = timeStamp
            _errorNr = errorNr
            _errorSource = errorSource
            _errorMsg = errorMsg
            Dim showHandler As New EventHandler(AddressOf ShowDBError)
            Invoke(showHandler)
        Catch
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' The modifier values are single bits, so combinations add up: Control+Shift is 6. Modkeyup is
    ''' &amp;H1000, above all of them.
    ''' </summary>
    Private Enum KeyModifiers
        None = 0 '&H0
        Alt = 1 ' &H1
        Control = 2 '&H2
        Shift = 4 ' &H4
        Windows = 8 ' &H8
        Modkeyup = &H1000
    End Enum
    ''' <summary>
    ''' Holds a key code and a modifier value together with a field number and a field type.
    ''' </summary>
    Structure Hotkey
        Public FeldNr As Integer
        Public FeldTyp As Integer
        Public Modifier As Integer
        Public Key As Integer
    End Structure

    Private Enum AufrufFunktion
        ProgrammAufruf
        TextReport
        DBReport
        Meldestatistik
    End Enum

    ''' <summary>
    ''' Prepares a change to picture BildNR and returns False only when its field file is missing.
    ''' Example: BildNR 7 looks for m_ProjectFolder &amp; "FELDB007", so m_ProjectFolder must end in
    ''' a path separator. With BiB_Flag set on a main form it opens the picture in a new child form;
    ''' otherwise it pushes the current picture number and records the request.
    ''' </summary>
    Public Function BildWechselVorbereiten(ByVal BildNR As Integer, ByVal BiB_Flag As Boolean, Optional ByVal Bild_Offset_GR As Integer = 0, Optional ByVal Bild_Offset_PV As Integer = 0, Optional ByVal Bild_Offset_Array As Integer = 0, Optional ByVal Bild_Offset_Station As String = Nothing, Optional ByVal Bild_Offset_Datenbereich As String = Nothing, Optional ByVal Bild_Offset_Offset As String = Nothing) As Boolean
        Dim bnbFile As String = m_ProjectFolder & "FELDB" & BildNR.ToString("D3")
        If Not System.IO.File.Exists(bnbFile) Then
            Return False
        Else
            If BiB_Flag Then
                If Not m_bBildImBild Then
                    ' The child form is built hidden and titled from htBN (keyed by BildNR - 1) or
                    ' from sLocale(32), unless it uses Bildformat. Its picture and input list are
                    ' created before it is shown.
                    Dim frInhalt As New frmRuntime(True)
                    frInhalt.Visible = False
                    If Not frInhalt.Bildformat Then
                        If htBN.ContainsKey(BildNR - 1) Then
                            frInhalt.Text = htBN.Item(BildNR - 1).ToString
                        Else
                            frInhalt.Text = sLocale(32)
                        End If
                    End If

                    Dim tstrck As PicturePushPop_struct
                    m_PicturePushPop.Push(tstrck)


                    frInhalt.BildErstellen(BildNR)

                    frInhalt.EingabeFeldListeAnlegen()
                    If Not frInhalt.Visible Then
                        frInhalt.Show()
                    End If
                    fr = frInhalt
                    frInhalt.m_ParentForm = Me
                    ' A Bildformat child is placed at its stored m_bBildFormatPoint. Both paths
                    ' call SetActiveWindowPos first with HWND_TOPMOST and then with HWND_TOP.
                    If frInhalt.Bildformat Then

                        frInhalt.Left = frInhalt.m_bBildFormatPoint.X
                        frInhalt.Top = frInhalt.m_bBildFormatPoint.Y
                        SetActiveWindowPos(GetHwnd(frInhalt), HWND_TOPMOST, frInhalt.Left, frInhalt.Top, 0, 0, 67)
                        SetActiveWindowPos(GetHwnd(frInhalt), HWND_TOP, frInhalt.Left, frInhalt.Top, 0, 0, 67)


                    Else
                        SetActiveWindowPos(GetHwnd(frInhalt), HWND_TOPMOST, frInhalt.Left, frInhalt.Top, 0, 0, 67)
                        SetActiveWindowPos(GetHwnd(frInhalt), HWND_TOP, frInhalt.Left, frInhalt.Top, 0, 0, 67)
                    End If
                    frInhalt.Visible = True
                    ' The parent's key timer and input stay disabled while the child is open, and
                    ' the child's OnClosing re-enables both.
                    KeyStateTimer.Enabled = False
                    Enabled = False
                    SysLog(LogEreignisKlasse.PICTURE_CHANGE, "PICTURE_CHANGE TO " & m_iBildIndex.ToString, m_iBildIndex, 0, "", "", "", "")
                    Return True
                Else
                    Dim t As PicturePushPop_struct
                    t.PictureNumber = m_iBildIndex
                    m_PicturePushPop.Push(t)
                    ' Numeric offsets are always overwritten, with 0 when they are omitted. The
                    ' string offsets change only when a non-empty value is passed, so otherwise
                    ' the earlier values stay.
                    glb_BildOffset_GR = Bild_Offset_GR
                    glb_BildOffset_PV = Bild_Offset_PV
                    glb_BildOffset_Array = Bild_Offset_Array
                    If Bild_Offset_Station IsNot Nothing AndAlso Bild_Offset_Station.Length > 0 Then
                        glb_BildOffset_Station = Bild_Offset_Station
                    End If
                    If Bild_Offset_Datenbereich IsNot Nothing AndAlso Bild_Offset_Datenbereich.Length > 0 Then
                        glb_BildOffset_Datenbereich = Bild_Offset_Datenbereich
                    End If
                    If Bild_Offset_Offset IsNot Nothing AndAlso Bild_Offset_Offset.Length > 0 Then
                        glb_BildOffset_Offset = Bild_Offset_Offset
                    End If
                    glbMenüBildWechsel = BildNR
                    Return True
                End If
            Else
                ' Without BiB_Flag, pushes the current picture number for a later return, sets the
                ' offsets by the same rules, and stores BildNR in glbMenüBildWechsel instead of
                ' loading the picture here.
                Dim t As PicturePushPop_struct
                t.PictureNumber = m_iBildIndex
                m_PicturePushPop.Push(t)
                glb_BildOffset_GR = Bild_Offset_GR
                glb_BildOffset_PV = Bild_Offset_PV
                glb_BildOffset_Array = Bild_Offset_Array
                If Bild_Offset_Station IsNot Nothing AndAlso Bild_Offset_Station.Length > 0 Then
                    glb_BildOffset_Station = Bild_Offset_Station
                End If
                If Bild_Offset_Datenbereich IsNot Nothing AndAlso Bild_Offset_Datenbereich.Length > 0 Then
                    glb_BildOffset_Datenbereich = Bild_Offset_Datenbereich
                End If
                If Bild_Offset_Offset IsNot Nothing AndAlso Bild_Offset_Offset.Length > 0 Then
                    glb_BildOffset_Offset = Bild_Offset_Offset
                End If
                glbMenüBildWechsel = BildNR
                Return True
            End If
        End If
    End Function


End Class
