''' <summary>
''' Polls process values into each line-animation entry in Diagramme and draws them as connected
''' line segments on a cached off-screen bitmap. Aktualisieren reads consecutive 16-bit values, or
''' array elements for variables of type 8, into Werte and compares them with Werte_Kopie. It
''' derives line width, colour, style and draw mode from the first value, and requests a repaint
''' when something changed or the validity state changed. OnPaint treats every later value as a
''' point, with the low byte as X and the high byte as Y, draws segments between neighbouring points
''' and copies the bitmap to the screen.
''' </summary>
Public Class CLinienAnimation
    Inherits CSteuerelement
    Private m_HGFarbe As Color

    Private m_D3Darst As Boolean

    ''' <summary>
    ''' Entries are cast to LAInfo in both Aktualisieren and OnPaint, so any other element type
    ''' throws there and is caught.
    ''' </summary>
    Private m_LAList As New ArrayList

    Private m_hWnd As IntPtr
    Private m_iGDIBackColor As Integer
    Private m_iHighlightColor As Integer = 14872561
    Private m_iBorderColor As Integer = 10070188
    Private m_penHighlight As IntPtr = System.IntPtr.Zero
    Private m_penBorder As IntPtr = System.IntPtr.Zero
    Private m_dSkalierungX As Double = 1
    Private m_dSkalierungY As Double = 1
    ''' <summary>
    ''' Latches after the first error in Aktualisieren, so the error handler reports only once per
    ''' control even though polling repeats.
    ''' </summary>
    Private m_bFehlerAktualisieren As Boolean = False
    Private m_bFehlerOnPaint As Boolean = False
    Dim hDC As IntPtr = New IntPtr
    Dim hDCOff As IntPtr = New IntPtr
    Dim hBitmap2 As IntPtr = New IntPtr
    Dim hBitmap As IntPtr = New IntPtr
    ''' <summary>
    ''' Off-screen buffer, reused across paints and rebuilt whenever the client size changes.
    ''' </summary>
    Dim m_bmpOff As Bitmap = Nothing

    Public Property Diagramme() As ArrayList
        Get
            Return m_LAList
        End Get
        Set(ByVal value As ArrayList)
            m_LAList = value
        End Set
    End Property

    Public Property Skalierung_X() As Double
        Get
            Return m_dSkalierungX
        End Get
        Set(ByVal Value As Double)
            m_dSkalierungX = Value
        End Set
    End Property

    Public Property Skalierung_Y() As Double
        Get
            Return m_dSkalierungY
        End Get
        Set(ByVal Value As Double)
            m_dSkalierungY = Value
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Return m_D3Darst
        End Get
        Set(ByVal Value As Boolean)
            m_D3Darst = Value
        End Set
    End Property

    Public Property Hintergrundfarbe() As Integer
        Get
            Return m_iGDIBackColor
        End Get
        Set(ByVal Value As Integer)
            m_iGDIBackColor = Value
        End Set
    End Property

    <System.Runtime.InteropServices.DllImportAttribute("coredll.dll", EntryPoint:="GetObject")> _
    Private Shared Function GetObject(ByVal hgdiobj As IntPtr, ByVal cbBuffer As Integer, _
            ByRef lpvObject As _BITMAP) As Integer
    End Function

    Private Structure _BITMAP
        Dim bmType As Integer
        Dim bmWidth As Integer
        Dim bmHeight As Integer
        Dim bmWidthBytes As Integer
        Dim bmPlanes As Short
        Dim bmBitsPixel As Short
        Dim bmBits As Integer
    End Structure

    Public Overrides Sub Aktualisieren()
        Try
            Dim LAEnum As IEnumerator
            Dim bWertNeu As Boolean = False
            Dim BArray As BitArray, bPVZustand As Boolean
            Dim dPV As Double
            Dim bWert() As Byte, i, iFarbe, iTyp, iz As Integer
            Dim LAInfo As LAInfo
            Dim PVAdresse As PVADR
            Dim bString As Boolean
            Dim Linienbreite As Integer
            Dim Zeichenmodus As Integer
            Dim y As Integer
            LAEnum = Diagramme.GetEnumerator()
            Do While LAEnum.MoveNext()
                LAInfo = CType(LAEnum.Current, LAInfo)
                bPVZustand = False
                PVAdresse = LAInfo.PVAdresse
                ReDim bWert(1)
                bString = False
                ' Type 8 variables are read element by element through ArrayIndex; all other types
                ' are read as consecutive 16-bit process values by advancing PV.
                Select Case VDF(LAInfo.PVAdresse.GR, LAInfo.PVAdresse.PV).VariablenTyp
                    Case 8
                        bString = True
                End Select
                PVAdresse.BitAnzahl = 16
                PVAdresse.PV = LAInfo.PVAdresse.PV
                For y = 0 To LAInfo.Werte.Length - 1
                    If bString = False Then
                        dPV = LesePV16(PVAdresse)
                        PVAdresse.PV = CType(PVAdresse.PV + 1, Int16)
                    Else
                        dPV = LesePVA(PVAdresse)
                        PVAdresse.ArrayIndex = CType(PVAdresse.ArrayIndex + 1, Int16)
                    End If
                    ' A value outside the Int16 range makes CType throw; the Catch below reports
                    ' it once and the remaining entries are skipped for this cycle.
                    LAInfo.Werte(y) = CType(dPV, Int16)
                    ' Werte_Kopie keeps the last seen values. bWertNeu is not reset per entry, so
                    ' once one entry changes, the style fields are also recomputed for every entry
                    ' that follows.
                    If LAInfo.Werte(y) <> LAInfo.Werte_Kopie(y) Then
                        LAInfo.Werte_Kopie(y) = LAInfo.Werte(y)
                        bWertNeu = True
                    End If
                Next
                If bWertNeu Then
                    ' Werte(0) is a style word, not a point. GetBytes is little-endian, so
                    ' bWert(0) is the low byte holding the flag bits and bWert(1) is the high byte
                    ' holding the colour index.
                    bWert = BitConverter.GetBytes(LAInfo.Werte(0))
                    Dim barr(0) As Byte
                    barr(0) = bWert(0)
                    BArray = New BitArray(barr)
                    ' QBColor accepts only 0 to 15, so larger indices fall back to 15; a high byte
                    ' of 20 gives QBColor(15).
                    If bWert(1) > 15 Then
                        iFarbe = QBColor(15)
                    Else
                        iFarbe = QBColor(bWert(1))
                    End If
                    ' Bit 0 is the draw mode, and bits 1 to 4 each add one to the width. For a low
                    ' byte &H13 (bits 0, 1 and 4 set), Zeichenmodus is 1 and Linienbreite is 3.
                    Zeichenmodus = Convert.ToInt32(BArray.Item(0))
                    Linienbreite = 1
                    For iz = 1 To 4
                        If BArray.Item(iz) = True Then
                            Linienbreite += 1
                        End If
                    Next
                    ' Bits 7, 6 and 5 select the line type only at width 1, with the highest set
                    ' bit winning. For wider lines iTyp keeps the value from an earlier entry,
                    ' starting at 0.
                    If Linienbreite = 1 Then
                        If BArray.Item(7) = True Then
                            iTyp = 3
                        ElseIf BArray.Item(6) = True Then
                            iTyp = 2
                        ElseIf BArray.Item(5) = True Then
                            iTyp = 1
                        Else
                            iTyp = 0
                        End If
                    End If
                    LAInfo.Linienbreite = Linienbreite
                    LAInfo.Linienfarbe = iFarbe
                    LAInfo.Linientyp = iTyp
                    LAInfo.Zeichenmodus = Zeichenmodus
                End If
            Loop
            If ValueIsInvalid_Changed Then Invalidate()
            If bWertNeu Then
                ' When BinAmLayerAktualisieren is set, a changed value does not invalidate here; a
                ' validity change has already invalidated above.
                If BinAmLayerAktualisieren Then Exit Sub
                Invalidate()
            End If
        Catch ex As Exception
            If Not m_bFehlerAktualisieren Then
                Dim FV As New CFehlerVariablen
                CFehlerBehandlung.FehlerBehandeln(ex, "LinienAnimation:Aktualisieren", FV, False, False)
                m_bFehlerAktualisieren = True
            End If
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try

            If Clear_Active Then Exit Sub
            If Not m_Aktualisieren Then Exit Sub

            ' Static locals keep the last seen position between paints, so moving the control
            ' forces the transparent background to be fetched again.
            Static iLeft As Integer = Me.Left
            Static iTop As Integer = Me.Top
            Dim bRefresh As Boolean = False

            If iLeft <> Me.Left Then
                iLeft = Me.Left
                bRefresh = True
            End If
            If iTop <> Me.Top Then
                iTop = Me.Top
                bRefresh = True
            End If
            ' A failed allocation is swallowed; Graphics.FromImage then throws on Nothing, and the
            ' outer Catch leaves the frame unpainted.
            If m_bmpOff Is Nothing Then
                Try
                    m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                Catch ex As Exception
                End Try
            Else
                If m_bmpOff.Width <> Me.ClientSize.Width Or m_bmpOff.Height <> Me.ClientSize.Height Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception
                    End Try
                    bRefresh = True
                End If
            End If
            Dim g1 As Graphics
            g1 = Graphics.FromImage(m_bmpOff)
            If Me.Transparent = True Then
                If bRefresh Then
                    Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
                End If
            End If
            If Me.Transparent = True And Not Me.Hintergrundbild Is Nothing Then
                ' The source rectangle is taken at the control's Left/Top within Hintergrundbild.
                If Not Me.Hintergrundbild Is Nothing Then g1.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            Else
                ' The colour integer is unpacked with red in the low byte, green in the next and
                ' blue in the third; the value 255 gives pure red.
                g1.Clear(Color.FromArgb(Me.Hintergrundfarbe And &HFFL, (Me.Hintergrundfarbe \ &H100L) And &HFFL, (Me.Hintergrundfarbe \ &H10000) And &HFFL))
            End If
            Dim LAInfo As LAInfo
            Dim bPVZustand As Boolean = True

            Dim bvorherw(1) As Byte
            Dim b(1) As Byte
            Dim LAEnum As IEnumerator
            Dim c As Color
            Dim i As Integer
            Dim x1, x2 As Short
            Dim y1, y2 As Short
            Dim linienstift As Pen
            LAEnum = Diagramme.GetEnumerator()
            Do While LAEnum.MoveNext()
                LAInfo = CType(LAEnum.Current, LAInfo)
                b = New Byte(1) {}
                bvorherw = New Byte(1) {}
                c = Color.FromArgb(LAInfo.Linienfarbe And &HFFL, (LAInfo.Linienfarbe \ &H100L) And &HFFL, (LAInfo.Linienfarbe \ &H10000) And &HFFL)
                ' The pen is one pixel wider than the stored width, so width 1 draws 2 pixels
                ' wide.
                linienstift = New Pen(c, LAInfo.Linienbreite + 1)
                ' Index 0 is skipped because it holds the style word; each pass joins point i to
                ' point i+1.
                For i = 1 To LAInfo.Werte.Length - 2
                    b = BitConverter.GetBytes(LAInfo.Werte(i))
                    bvorherw = BitConverter.GetBytes(LAInfo.Werte(i + 1))
                    x1 = Convert.ToInt16(b(0) * Skalierung_X)
                    ' Y is flipped so that a high byte of 255 lies at the top. The value &H4020
                    ' with scale 1 gives x 32 and y 191. A scaled coordinate above 32767 makes
                    ' Convert.ToInt16 throw, and the outer Catch abandons the paint.
                    y1 = Convert.ToInt16((255 - b(1)) * Skalierung_Y)
                    x2 = Convert.ToInt16(bvorherw(0) * Skalierung_X)
                    y2 = Convert.ToInt16((255 - bvorherw(1)) * Skalierung_Y)
                    If LAInfo.Werte(i) <> LAInfo.Werte(i + 1) Then
                        g1.DrawLine(linienstift, CInt(x1), CInt(y1), CInt(x2), CInt(y2))
                    Else
                        ' When two neighbouring points are equal, no segment is drawn and the
                        ' extra increment makes the next pair start at i+2.
                        i = i + 1
                    End If
                Next
                If bPVZustand Then
                    bPVZustand = False
                End If
            Loop
            If Darstellung_3D = True Then
                Draw3DBorder(Me, g1, 0)
            End If
            ' A configured status address marks the control as possibly inactive, so the inactive
            ' overlay is drawn over the lines.
            If StatusAdresse.BitAnzahl > 0 Then
                DrawInactive(g1)
            End If

            If ValueIsInvalid() Then
                DrawInvalidOnlineValue(g1, Me.Width, Me.Height, ForeColor)
            End If
            ' All drawing goes to the bitmap first and reaches the screen in this single copy.
            e.Graphics.DrawImage(m_bmpOff, 0, 0)
            g1 = Nothing

        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The GDI handles are released through the Windows CE wrapper on that platform and
            ' through ModAPIWrapper elsewhere; any exception is discarded.
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                GDIWinCE.DeleteObject(m_penHighlight)
                GDIWinCE.DeleteObject(m_penBorder)
                GDIWinCE.DeleteObject(hBitmap)
                GDIWinCE.DeleteObject(hBitmap2)
            Else
                ModAPIWrapper.DeleteObject(m_penHighlight)
                ModAPIWrapper.DeleteObject(m_penBorder)
                ModAPIWrapper.DeleteObject(hBitmap)
                ModAPIWrapper.DeleteObject(hBitmap2)
            End If
            m_HGFarbe = Nothing
            ' After this the list is Nothing, so Diagramme returns Nothing and a later
            ' Aktualisieren or OnPaint throws into its own Catch.
            m_LAList.Clear()
            m_LAList = Nothing
            System.GC.SuppressFinalize(Me)
        Catch
        Finally
        End Try
    End Sub
    Public Sub New()
    End Sub
    Private Sub CLinienAnimation_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Mouse-up events are passed to SetzeSystemEreignisMaustaste with their event arguments.
        SetzeSystemEreignisMaustaste(e)
    End Sub
End Class
''' <summary>
''' Public field container with no logic of its own; its array fields stay Nothing until code
''' outside it allocates them.
''' </summary>
Public Class LDInfo
    Public PVAdresse As PVADR
    Public PVAnzMW As PVADR
    Public VGFarbe As Integer
    Public MinAdresse As PVADR
    Public MaxAdresse As PVADR
    Public Faktor As Double
    Public Offset As Integer
    Public Linienbreite As Linienbreite
    Public Linientyp As Linientyp
    Public MinWert As Double
    Public MaxWert As Double
    Public AnzMW As Integer
    Public Messwerte() As Double
    Public Messwerte_Kopie() As Double
    Public Abstand As Double
    Public LayerNR As Integer
    Public DatenTypAnzeige As Integer
    Public Orientierung As Integer
    Public FeldNR As Integer
    Public StatusAdresse As PVADR
End Class
