' Implements a key-like control that draws a per-language text or a symbol and turns a word in a
' process value into actions. Each call of Aktualisieren reads the address in PVADResse and
' compares it with PVWert. On a change it either locks the control or, when bit value 2 is set,
' runs the command held in TastenCodes and writes a cleared value back. OnPaint renders everything
' into the off-screen bitmap m_bmpOff and copies it to the screen in one step, so
' OnPaintBackground stays empty. The font getters and HoleSchriftart share one rule for choosing
' between the per-language arrays and the FieldFontEx table, while the mouse handlers only toggle
' bMouseDown.
Option Explicit On

Imports CALROZO.ModGlobal
Imports CALROZO.ModRegion

Partial Public Class cTastenTransfer
    Inherits CSteuerelement
    ''' <summary>
    ''' True between mouse down and mouse up on an input field; while set, OnPaint draws the border
    ''' with style 0 and leaves out the input frame.
    ''' </summary>
    Protected bMouseDown As Boolean
    Private m_3DDarstellung As Boolean = False

    ''' <summary>
    ''' Per-language style flags for slots 0 to 2, added together: 1 bold, 2 italic, 4 strikeout, 8
    ''' underline. For example, 5 means bold plus strikeout.
    ''' </summary>
    Private m_TextParameter(2) As Integer
    Private m_Schriftarten(2) As String
    Private m_Schriftgrößen(2) As Integer
    ''' <summary>
    ''' Eight text slots by three languages; the Text getter takes the first index from IndexSetzen
    ''' and the second from Projekt.AktuelleSprache.
    ''' </summary>
    Private m_Texte(7, 2) As String

    ''' <summary>
    ''' Sixteen colour slots; OnPaint picks one via IndexSetzen and copies it into BackColor on
    ''' every paint, so a BackColor set from outside is overwritten.
    ''' </summary>
    Private m_Hintergründe(15) As Color
    Private m_Vordergründe(15) As Color
    Private m_Symbol As Boolean
    ''' <summary>
    ''' Eight slots, but OnPaint only draws entry 0, and only when it is a Bitmap or an
    ''' AlphaImaging.IImage; any other type draws nothing.
    ''' </summary>
    Private m_Symbole(7) As Object 'Bitmap or IImage
    Private m_MinWert As Short
    Private m_MaxWert As Short
    ''' <summary>
    ''' Reused across paints, rebuilt when the client size changes and released in Dispose.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing
    Private m_iAusrichtung As Integer
    ''' <summary>
    ''' Trimmed before use: "%1" to "%5" select built-in actions, and any other text is passed to
    ''' Sendkeys as a key code.
    ''' </summary>
    Private m_Tastencodes As String = ""
    ''' <summary>
    ''' When empty, Aktualisieren passes the handle of fr to Sendkeys; otherwise it passes a zero
    ''' handle together with this name.
    ''' </summary>
    Private m_NameDerAnwendung As String = ""
    Private m_FunktionsTaste As String = ""
    Private m_Sichtbar As Boolean = False

    ''' <summary>
    ''' The first Aktualisieren call only sets this and repaints; keys are evaluated from the next
    ''' detected change on.
    ''' </summary>
    Public m_bInitialized As Boolean = False

    ''' <summary>
    ''' The setter discards its value, so the caption can only change through Feldtexte or the
    ''' language. In symbol mode the getter returns an empty string.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            If Not AlsSymbol Then
                ' Mono legt das Fenster nur mit einem Text an; ein leerer Eintrag ist Nothing.
                Return m_Texte(IndexSetzen(m_Texte, 0), Projekt.AktuelleSprache) & ""
            Else
                Return String.Empty
            End If
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' This property and the other array properties below hand over the array reference itself, so
    ''' changing elements of a returned array changes what OnPaint draws, without triggering a
    ''' repaint.
    ''' </summary>
    Public Property Symbole() As Object() ' Bitmap() or IImage()
        Get
            Return m_Symbole
        End Get
        Set(ByVal Value() As Object)
            m_Symbole = Value
        End Set
    End Property

    Public Property Feldtexte() As String(,)
        Get
            Return m_Texte
        End Get

        Set(ByVal Value(,) As String)
            m_Texte = Value
        End Set
    End Property

    Public Property Sichtbar() As Boolean
        Get
            Return m_Sichtbar
        End Get
        Set(ByVal Value As Boolean)
            m_Sichtbar = Value
        End Set
    End Property

    Public Property AlsSymbol() As Boolean
        Get
            AlsSymbol = m_Symbol
        End Get

        Set(ByVal Value As Boolean)
            m_Symbol = Value
        End Set
    End Property

    Public Property Textparameter() As Integer()
        Get
            Return m_TextParameter
        End Get

        Set(ByVal Value() As Integer)
            m_TextParameter = Value
        End Set
    End Property

    Public Property Hintergrundfarben() As Color()
        Get
            Return m_Hintergründe
        End Get

        Set(ByVal Value() As Color)
            m_Hintergründe = Value
        End Set
    End Property

    Public Property Vordergrundfarben() As Color()
        Get
            Return m_Vordergründe
        End Get

        Set(ByVal Value() As Color)
            m_Vordergründe = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters here, this one invalidates, so the border change shows at once.
    ''' </summary>
    Public Property Darstellung_3D() As Boolean
        Get
            Darstellung_3D = m_3DDarstellung
        End Get

        Set(ByVal Value As Boolean)
            m_3DDarstellung = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Stores nothing per control; it reads and writes Projekt.AktuelleSprache, the index every
    ''' text and font lookup in this class uses.
    ''' </summary>
    Public Property Sprache() As Integer
        Get
            Return Projekt.AktuelleSprache
        End Get

        Set(ByVal Value As Integer)
            Projekt.AktuelleSprache = Value
        End Set
    End Property

    Public Property Schriftgrößen() As Integer()
        Get
            Return m_Schriftgrößen
        End Get

        Set(ByVal Value() As Integer)
            m_Schriftgrößen = Value
        End Set
    End Property

    Public Property Schriftarten() As String()
        Get
            Return m_Schriftarten
        End Get

        Set(ByVal Value() As String)
            m_Schriftarten = Value
            Invalidate()
        End Set
    End Property

    Public Property TastenCodes() As String
        Get
            Return m_Tastencodes
        End Get

        Set(ByVal Value As String)
            m_Tastencodes = Value
        End Set
    End Property

    Public Property NameDerAnwendung() As String
        Get
            NameDerAnwendung = m_NameDerAnwendung
        End Get

        Set(ByVal Value As String)
            m_NameDerAnwendung = Value
        End Set
    End Property

    Public Property Ausrichtung() As Integer
        Get
            Ausrichtung = m_iAusrichtung
        End Get

        Set(ByVal Value As Integer)
            m_iAusrichtung = Value
        End Set
    End Property

#Region "Read-Only Font-Eigenschaften"
    Public ReadOnly Property GetFontName() As String
        Get
            Dim bExFont As Boolean = False
            GetFontName = ""

            ' FieldFontEx is used only when it has more than three entries, and then it is indexed
            ' by the raw language. The per-language arrays clamp the language to 2, so language 4
            ' reads slot 2 there.
            If FieldFontEx Is Nothing Then
                bExFont = False
            Else
                If FieldFontEx.Length > 3 Then bExFont = True
            End If

            If Not bExFont Then
                Dim aktiveSprache As Integer = Projekt.AktuelleSprache
                ' Languages beyond the third reuse the last slot of the three-element arrays.
                If aktiveSprache > 2 Then aktiveSprache = 2
                GetFontName = Schriftarten(aktiveSprache)
            Else
                ' FontNR is an index into glbFieldFontList, which supplies the face name.
                GetFontName = glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR)
            End If
        End Get
    End Property

    Public ReadOnly Property GetFontStyleInteger() As Integer
        Get
            Dim bExFont As Boolean = False
            ' Same selection rule as GetFontName, returning the raw flag word described at
            ' m_TextParameter.
            If FieldFontEx Is Nothing Then
                bExFont = False
            Else
                If FieldFontEx.Length > 3 Then bExFont = True
            End If

            If Not bExFont Then
                Dim aktiveSprache As Integer = Projekt.AktuelleSprache
                If aktiveSprache > 2 Then aktiveSprache = 2
                GetFontStyleInteger = Textparameter(aktiveSprache)
            Else
                GetFontStyleInteger = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If
        End Get
    End Property

    Public ReadOnly Property GetFontStyle() As System.Drawing.FontStyle
        Get
            Dim bExFont As Boolean = False
            Dim icEditFontParams As Integer
            If FieldFontEx Is Nothing Then
                bExFont = False
            Else
                If FieldFontEx.Length > 3 Then bExFont = True
            End If

            If Not bExFont Then
                Dim aktiveSprache As Integer = Projekt.AktuelleSprache
                If aktiveSprache > 2 Then aktiveSprache = 2
                icEditFontParams = Textparameter(aktiveSprache)
            Else
                icEditFontParams = FieldFontEx(Projekt.AktuelleSprache).FontParameter
            End If

            ' Only bit 1 assigns; the later bits OR into a result that starts at the enum default,
            ' Regular. For example, 6 yields Italic or Strikeout.
            If (icEditFontParams And 1) Then GetFontStyle = FontStyle.Bold
            If (icEditFontParams And 2) Then GetFontStyle = GetFontStyle Or FontStyle.Italic
            If (icEditFontParams And 4) Then GetFontStyle = GetFontStyle Or FontStyle.Strikeout
            If (icEditFontParams And 8) Then GetFontStyle = GetFontStyle Or FontStyle.Underline
        End Get

    End Property

    Public ReadOnly Property GetFontSize() As Integer
        Get
            Dim bExFont As Boolean = False
            If FieldFontEx Is Nothing Then
                bExFont = False
            Else
                If FieldFontEx.Length > 3 Then bExFont = True
            End If

            If Not bExFont Then
                Dim aktiveSprache As Integer = Projekt.AktuelleSprache
                If aktiveSprache > 2 Then aktiveSprache = 2
                GetFontSize = Schriftgrößen(aktiveSprache)
            Else
                GetFontSize = FieldFontEx(Projekt.AktuelleSprache).Fontsize
            End If
        End Get
    End Property
#End Region

    Public ReadOnly Property GetForeColor() As Integer
        Get
            Dim abyArray() As Byte
            Dim abyArray2() As Byte
            Dim i As Integer
            ' Fix font color es wurde irrtümlich der hintergrund codiert. (FF = weiß)
            i = Vordergrundfarben(IndexSetzen(m_Vordergründe)).ToArgb
            ' ToArgb bytes come out little-endian as B, G, R, A. The reordering below builds R, G,
            ' B, 0, so red (255, 0, 0) becomes &H000000FF. That is the 0x00BBGGRR layout of a
            ' Win32 COLORREF, which OnPaint passes to CFont.DrawTextExt.
            abyArray = System.BitConverter.GetBytes(i)
            abyArray(3) = &H0
            ReDim abyArray2(3)
            abyArray2(0) = abyArray(2)
            abyArray2(1) = abyArray(1)
            abyArray2(2) = abyArray(0)
            Return BitConverter.ToInt32(abyArray2, 0)
        End Get
    End Property

    ''' <summary>
    ''' Builds a new Font on each call, and the caller must dispose it, as OnPaint does. Any
    ''' exception, for example a size of zero, makes it return Nothing, and OnPaint then falls back
    ''' to a clone of Me.Font.
    ''' </summary>
    Public Function HoleSchriftart() As System.Drawing.Font
        Dim objFnt As Font
        Dim icEditFontParams As Integer
        Try
            Dim strSchriftart As String
            Dim bExFont As Boolean = False
            Dim tmpStyle As FontStyle
            strSchriftart = ""

            If FieldFontEx Is Nothing Then
                bExFont = False
            Else
                If FieldFontEx.Length > 3 Then bExFont = True
            End If

            ' The per-language branch returns directly; the FieldFontEx branch reaches the Return
            ' after the Try.
            If Not bExFont Then
                Dim aktiveSprache As Integer = Projekt.AktuelleSprache
                If aktiveSprache > 2 Then aktiveSprache = 2
                strSchriftart = Schriftarten(aktiveSprache)
                If (Textparameter(aktiveSprache) And 1) Then tmpStyle = FontStyle.Bold
                If (Textparameter(aktiveSprache) And 2) Then tmpStyle = tmpStyle Or
                                    FontStyle.Italic
                If (Textparameter(aktiveSprache) And 4) Then tmpStyle = tmpStyle Or
                                    FontStyle.Strikeout
                If (Textparameter(aktiveSprache) And 8) Then tmpStyle = tmpStyle Or
                                    FontStyle.Underline
                objFnt = New System.Drawing.Font(strSchriftart, Schriftgrößen(aktiveSprache), tmpStyle)
                Return objFnt
            Else
                strSchriftart = glbFieldFontList(FieldFontEx(Projekt.AktuelleSprache).FontNR)
                icEditFontParams = FieldFontEx(Projekt.AktuelleSprache).FontParameter
                If (icEditFontParams And 1) Then tmpStyle = FontStyle.Bold
                If (icEditFontParams And 2) Then tmpStyle = tmpStyle Or
                                    FontStyle.Italic
                If (icEditFontParams And 4) Then tmpStyle = tmpStyle Or
                                    FontStyle.Strikeout
                If (icEditFontParams And 8) Then tmpStyle = tmpStyle Or
                                    FontStyle.Underline
                objFnt = New System.Drawing.Font(strSchriftart, CInt(FieldFontEx(Projekt.AktuelleSprache).Fontsize), tmpStyle)
            End If

        Catch ex As Exception 'sonst: Ausnahme Ausehen
            'Muss aber egal bleiben, vorhandene laufen lassen
            objFnt = Nothing ' Funktion soll leer zurückkehren
        End Try
        Return objFnt
    End Function
    ''' <summary>
    ''' Left empty so the surface is not erased before OnPaint copies the full off-screen bitmap
    ''' over it, which avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Steuerelement zeichnen
        Dim gr As Graphics
        Dim iBildMerken As Boolean
        Try
            ' When either flag stops painting, nothing is drawn, not even the buffer from the
            ' previous paint.
            If Clear_Active Then Exit Sub
            ' Update der Hintergrundgrafik
            If Not m_Aktualisieren Then Exit Sub

            Me.BackColor = Me.Hintergrundfarben(Me.IndexSetzen(m_Hintergründe))
            Me.ForeColor = Me.Vordergrundfarben(Me.IndexSetzen(m_Vordergründe))

            iBildMerken = False
            ' Static locals in an instance method are kept per control. They start at the position
            ' of the first paint, so only a later move sets iBildMerken and fetches a new
            ' transparent background.
            Static iPosLeft As Integer = Me.Left
            Static iPosTop As Integer = Me.Top
            If iPosLeft <> Me.Left Then
                iPosLeft = Me.Left
                iBildMerken = True
            End If
            If iPosTop <> Me.Top Then
                iPosTop = Me.Top
                iBildMerken = True
            End If

            ' The first buffer is sized from Width and Height, and later paints compare it with
            ' ClientSize. If creating a new Bitmap fails, m_bmpOff stays Nothing,
            ' Graphics.FromImage throws into the outer Catch, and that paint is skipped.
            If m_bmpOff Is Nothing Then
                m_bmpOff = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            Else
                If (m_bmpOff.Width <> Me.ClientSize.Width) Or (m_bmpOff.Height <> Me.ClientSize.Height) Then
                    m_bmpOff.Dispose()
                    m_bmpOff = Nothing
                    Try
                        m_bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppRgb)
                    Catch ex As Exception
                    End Try
                    iBildMerken = True
                End If
            End If
            gr = Graphics.FromImage(m_bmpOff)
            If (Me.Transparent) Then
                If iBildMerken Then Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
            End If

            If (Me.Transparent) AndAlso (Not (Me.Hintergrundbild Is Nothing)) Then
                ' The source rectangle is the control's own Left, Top, Width and Height, so
                ' Hintergrundbild is read at the control's position, not from its origin.
                gr.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            Else
                DrawEffect(Me, gr)
            End If

            ' Drawn before the content; in symbol mode the same border is drawn again on top of
            ' the image.
            If m_3DDarstellung Then
                If (Me.Eingabefeld And (Not bMouseDown)) Then
                    Draw3DBorder(Me, gr, 1)
                Else
                    Draw3DBorder(Me, gr, 0)
                End If

            Else
            End If


            If Not AlsSymbol Then
                Dim strText As String
                strText = ""
                ' The painted text comes from GetFieldtext with the id from iFeldtexte, not from
                ' m_Texte. The language is passed as AktuelleSprache + 1, so language 0 is sent as
                ' 1.
                Dim id As Integer = iFeldtexte(IndexSetzen(m_Texte, 0))

                strText = GetFieldtext(id, Projekt.AktuelleSprache + 1)

                ' TextWinkel is multiplied by 90 for DrawTextExt, so 1 gives 90 and 2 gives 180.
                ' Without 3D the box is inset 2 pixels per side: a 100 by 40 control gives 2, 2,
                ' 96, 36.
                If (TextWinkel > 0) Then
                    Dim screen_handle As IntPtr = System.IntPtr.Zero
                    screen_handle = GetHwnd(Me)
                    Dim imgPosLeft As Integer
                    Dim imgPosTop As Integer
                    Dim imgPosWidth As Integer
                    Dim imgPosHeight As Integer
                    If Darstellung_3D = False Then
                        imgPosLeft = 2
                        imgPosTop = 2
                        imgPosWidth = Me.Width - 4
                        imgPosHeight = Me.Height - 4
                    Else
                        imgPosLeft = 0
                        imgPosTop = 0
                        imgPosWidth = Me.Width
                        imgPosHeight = Me.Height

                    End If
                    CFont.DrawTextExt(gr, screen_handle, strText, Me.GetFontName, Me.GetFontSize, Me.GetFontStyle, Me.GetForeColor, TextWinkel * 90, imgPosLeft, imgPosTop, imgPosWidth, imgPosHeight, 1)
                Else
                    Dim tmpFont As System.Drawing.Font
                    tmpFont = HoleSchriftart()
                    ' A clone is used so the Dispose below never disposes the control's own Font.
                    If tmpFont Is Nothing Then tmpFont = CType(Me.Font.Clone(), System.Drawing.Font)
                    DrawStringWordWrapped(gr, strText, 0, 0, Width, Height, Me.ForeColor, tmpFont, 1)
                    tmpFont.Dispose()
                End If

            Else
                Dim iIndex As Integer
                Dim objBmp As Bitmap
                Dim imgAttrNormal As System.Drawing.Imaging.ImageAttributes
                Dim iPosTranslate As Integer
                Dim NowIImage As AlphaImaging.IImage
                iIndex = IndexSetzen(m_Symbole)
                iIndex = 0

                If IsNothing(Symbole(iIndex)) = False Then
                    iPosTranslate = 0

                    ' With 3D the image is moved in by 2 pixels. A Bitmap is stretched to Width -
                    ' 4 by Height - 4, so 80 by 40 becomes 76 by 36, while an IImage gets Width -
                    ' 2 by Height - 2.
                    If m_3DDarstellung Then iPosTranslate = 2
                    Select Case (TypeOf Symbole(iIndex) Is System.Drawing.Bitmap)
                        Case True
                            imgAttrNormal = New System.Drawing.Imaging.ImageAttributes()
                            objBmp = CType(Symbole(iIndex), System.Drawing.Bitmap)
                            gr.DrawImage(objBmp, New Rectangle(iPosTranslate, iPosTranslate, Width - 2 * iPosTranslate, Me.Height - 2 * iPosTranslate),
                            0, 0, objBmp.Width, objBmp.Height, GraphicsUnit.Pixel, imgAttrNormal)
                            imgAttrNormal.Dispose()
                            objBmp = Nothing
                        Case Else
                            If TypeOf Symbole(iIndex) Is AlphaImaging.IImage Then
                                Dim hDC As IntPtr
                                ' The HDC must be released before gr is used again, because GDI+
                                ' calls fail on a Graphics with an outstanding HDC.
                                hDC = gr.GetHdc()
                                NowIImage = CType(Symbole(iIndex), AlphaImaging.IImage)
                                NowIImage.Draw(hDC, New Rectangle(iPosTranslate, iPosTranslate, Me.Width - iPosTranslate, Me.Height - iPosTranslate), Nothing)
                                gr.ReleaseHdc(hDC)
                                NowIImage = Nothing
                            End If
                    End Select
                Else
                End If

                If m_3DDarstellung Then
                    If (Me.Eingabefeld And (Not bMouseDown)) Then
                        Draw3DBorder(Me, gr, 1)
                    Else
                        Draw3DBorder(Me, gr, 0)
                    End If
                Else
                End If
            End If

            ' The overlays come last so they sit above text, symbol and border. The inactive
            ' marker is drawn when a status address is configured, then the invalid-value marker,
            ' then the input frame unless the key is pressed.
            If (StatusAdresse.BitAnzahl > 0) Then DrawInactive(gr)
            If ValueIsInvalid() Then DrawInvalidOnlineValue(gr, Width, Height, ForeColor)
            If IsCurrentInputField() AndAlso bMouseDown = False Then DrawInputFrame(gr, Me.Width, Me.Height)

            e.Graphics.DrawImage(m_bmpOff, 0, 0)

        Catch
        Finally
            ' Runs after an exception too; gr is Nothing when the failure happened before
            ' Graphics.FromImage.
            If gr IsNot Nothing Then gr.Dispose()
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Controls that are not input fields ignore the press and never show the pressed state.
        If Not Eingabefeld Then Exit Sub ' Steuerelement zeichnen
        bMouseDown = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Steuerelement zeichnen
        SetzeSystemEreignisMaustaste(e)
        ' The mouse event has already been reported above for every control; only input fields
        ' clear the pressed state and repaint.
        If Not Eingabefeld Then Exit Sub
        bMouseDown = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
    End Sub

    Public Overrides Sub Aktualisieren()
        Try
            ' The whole update is skipped while BinAmLayerAktualisieren is set.
            If BinAmLayerAktualisieren Then Exit Sub
            If ValueIsInvalid_Changed Then Invalidate()

            ' Eingabefeld
            ' Tastenbefehl wird auf die 16Bitadresse in PVADResse geschrieben und zurückgestellt
            Dim iWert As Short
            Dim bChanged As Boolean
            ' With no address configured, the value is 0 and bChanged stays False, so after
            ' initialization nothing further happens.
            If PVADResse.BitAnzahl = 0 Then
                iWert = 0
            Else
                iWert = LesePVA(PVADResse)
                ' The comparison uses PVWert, which is stored only after an evaluated change, not
                ' on the first call.
                bChanged = (iWert <> PVWert)
            End If


            If Not m_bInitialized Or bChanged Then
                If Not m_bInitialized Then
                    m_bInitialized = True
                    Invalidate()
                Else
                    'Tastendrücker auswerten
                    ' Freigabe
                    Dim hWnd As System.IntPtr
                    ' Bit value 1 locks the control: it stops being an input field and 1 is
                    ' written back. For example, reading 3 writes 1 and sends no key, because bit
                    ' value 2 is only checked when bit value 1 is clear.
                    If (iWert And 1) Then
                        Eingabefeld = False
                        iWert = 1
                        Dim myPVADR As PVADR
                        myPVADR.GR = PVADResse.GR
                        myPVADR.PV = PVADResse.PV
                        ' A local copy is written, so PVADResse itself keeps its own BitAnzahl.
                        myPVADR.BitAnzahl = 2
                        myPVADR.Offset = PVADResse.Offset
                        SchreibePV16(iWert, myPVADR, -1)
                        Invalidate()
                    Else
                        Eingabefeld = True
                        If (iWert And 2) Then
                            ' Sendet Tasten und Code an ein anderes Fenster
                            hWnd = New System.IntPtr(0)
                            If NameDerAnwendung.Length = 0 Then
                                hWnd = GetHwnd(fr)
                            End If

                            'weil bei win ce 4.2 bei nicht vorhanden sein des fensters eine undefinierbare ausnahmeverletzung kommt.
                            Select Case TastenCodes.Trim
                                ' Each trigger of %1, %2 or %5 creates and shows a new form
                                ' instance, and %5 also stores it in glbfrmMeldungsliste. %4 does
                                ' nothing but still reaches the write-back below.
                                Case "%1"
                                    Dim helpService As New frmVerInfo
                                    helpService.Show()
                                Case "%2"
                                    Dim motorStatus As New frmOnlineStatus
                                    motorStatus.Show()
                                Case "%3"
                                    fr.OnBenutzerClick()
                                Case "%4"
                                Case "%5" 'Meldungen
                                    Dim frmMeldungen As New frmMeldungsliste
                                    glbfrmMeldungsliste = frmMeldungen
                                    frmMeldungen.Show()
                                Case Else 'direkter Code
                                    Sendkeys(hWnd, NameDerAnwendung.Trim, TastenCodes.Trim)
                            End Select
                            ' The value from ClearBit16(iWert, 1) is written back through the same
                            ' group, variable and offset, and below it becomes the new comparison
                            ' base.
                            iWert = ClearBit16(iWert, 1)
                            Dim myPVADR As PVADR
                            myPVADR.GR = PVADResse.GR
                            myPVADR.PV = PVADResse.PV
                            myPVADR.BitAnzahl = 2
                            myPVADR.Offset = PVADResse.Offset
                            SchreibePV16(iWert, myPVADR, -1)
                            Invalidate()
                        End If
                    End If
                    ' Because the written value is stored, a device that keeps it does not
                    ' retrigger; only a new, different value starts another evaluation.
                    PVWert = iWert

                End If ' m_bInitialized	
                ' Repaints after every evaluated change, including the case with neither bit set,
                ' where only Eingabefeld became True.
                Invalidate()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Frees the off-screen bitmap and deletes the control's region before the base class disposes,
    ''' whatever the value of disposing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsNothing(m_bmpOff) Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        DeleteRegion(Me, Me.RGN)
        MyBase.Dispose(disposing)
    End Sub
End Class
