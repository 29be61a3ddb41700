' A line chart control that shows one polyline per entry in Diagramme. Aktualisieren reads each
' entry's values from process variables, either array contents looked up in ht_ARRAY or
' consecutive scalar addresses. It scales and clamps the values, stores them in the entry, and
' compares them with a kept copy to decide whether to call Invalidate. OnPaint reads only what
' Aktualisieren stored (MinWert, MaxWert, Abstand, Messwerte), so an entry shows nothing until it
' has been updated once. Drawing goes into a reused off-screen bitmap: first the background, then
' each visible layer's line, then an optional 3D border, and finally the bitmap is copied to the
' screen.
Imports VB = Microsoft.VisualBasic
Public Class CLinienDiagramm
    Inherits CALROZO.CSteuerelement

#Region " Windows Form Designer generated code "
    Private m_HGFarbe As Color                  ' Hintergrundfarbe
    Private m_D3Darst As Boolean              'True = 3D-Darstellung, False = Flach
    ''' <summary>
    ''' When True, OnPaint fills the background from m_hBGBitmapSymbol instead of the color; the
    ''' Symboldatei setter resets it to False when loading the symbol throws.
    ''' </summary>
    Private m_bHGAlsSymbol As Boolean = False
    ''' <summary>
    ''' Holds the LDInfo chart entries. Aktualisieren fills each entry's limits, count, spacing and
    ''' values in place, and OnPaint draws the entries in list order, so later lines overlap earlier
    ''' ones.
    ''' </summary>
    Private m_LDList As New ArrayList
    ''' <summary>
    ''' Set through Symboldatei and drawn unscaled at the top-left corner when HGAlsSymbol is True.
    ''' </summary>
    Private m_hBGBitmapSymbol As Bitmap         'Symbol für Hintergrundbild
    Private m_hBGBitmap As IntPtr               'Handle auf Hintergrundbild
    Private m_hWnd As IntPtr                    'Handle auf Control
    ''' <summary>
    ''' Packed with red in the low byte, green in the second byte and blue in the third, which is
    ''' how OnPaint unpacks it; for example &amp;H0000FF gives pure red.
    ''' </summary>
    Private m_iGDIBackColor As Integer          'Hintergrundfarbe
    Private m_iHighlightColor As Integer = &HE2EFF1 'Markierungsfarbe
    Private m_iBorderColor As Integer = &H99A8AC 'Borderfarbe
    ''' <summary>
    ''' Dispose passes this handle, together with m_penBorder and m_hBGBitmap, to DeleteObject of
    ''' the platform's GDI wrapper.
    ''' </summary>
    Private m_penHighlight As IntPtr = IntPtr.Zero  'Handle für rahmenstift Markierung
    Private m_penBorder As IntPtr = IntPtr.Zero  'Handle für Rahmenstift Border
    Private m_iSymbolBreite As Integer
    Private m_iSymbolHöhe As Integer
    Private pr_DatenTyp As Integer
    ''' <summary>
    ''' Set after the first error reported from Aktualisieren, so later failures there are swallowed
    ''' silently; nothing in this class clears it.
    ''' </summary>
    Private m_bFehlerAktualisieren As Boolean = False
    ''' <summary>
    ''' Same one-shot reporting flag as m_bFehlerAktualisieren, but for OnPaint.
    ''' </summary>
    Private m_bFehlerOnPaint As Boolean = False

    ''' <summary>
    ''' Start offset into array variables. It is subtracted from the array length when the count
    ''' comes from the array, and added to the index when reading DOUBLE_ARRAY.
    ''' </summary>
    Private pr_Offset_Array As Integer = 0
    ''' <summary>
    ''' Off-screen buffer that keeps its contents between paints; OnPaint recreates it only when the
    ''' client size changes.
    ''' </summary>
    Private m_bmpOff As Bitmap = Nothing

    ''' <summary>
    ''' Control-level display type. Aktualisieren and OnPaint read the DatenTypAnzeige of each
    ''' LDInfo entry instead of this value.
    ''' </summary>
    Public Property DatenTypAnzeige() As Integer
        Get
            Return pr_DatenTyp
        End Get
        Set(ByVal Value As Integer)
            pr_DatenTyp = Value
        End Set
    End Property

    Public Property SymbolBreite() As Integer
        Get
            Return m_iSymbolBreite
        End Get
        Set(ByVal Value As Integer)
            m_iSymbolBreite = Value
        End Set
    End Property

    Public Property SymbolHöhe() As Integer
        Get
            Return m_iSymbolHöhe
        End Get
        Set(ByVal Value As Integer)
            m_iSymbolHöhe = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning replaces the whole list. Both loops cast every element to LDInfo, so any other
    ''' element type throws and ends up in their Catch blocks.
    ''' </summary>
    Public Property Diagramme() As ArrayList
        Get
            Return m_LDList
        End Get
        Set(ByVal Value As ArrayList)
            m_LDList = Value
        End Set
    End Property

    Public Property HGAlsSymbol() As Boolean
        Get
            Return m_bHGAlsSymbol
        End Get
        Set(ByVal Value As Boolean)
            m_bHGAlsSymbol = Value
        End Set
    End Property

    ''' <summary>
    ''' Stellt die 3D-Darstellung dar oder gibt Sie zurück.
    ''' </summary>
    ''' <value>False = 2D-Darstellung, True = 3D-Darstellung.</value>
    Public Property Darstellung_3D() As Boolean
        Get
            Darstellung_3D = m_D3Darst
        End Get
        Set(ByVal Value As Boolean)
            m_D3Darst = Value
        End Set
    End Property

    ''' <summary>
    ''' Stellt den Hintergrund da oder gibt ihn zurück.
    ''' </summary>
    ''' <value>Hintergrundfarbe im GDI Format.</value>
    ''' <returns>Hintergrundfarbe im GDI Format.</returns>
    Public Property Hintergrundfarbe() As Integer
        Get
            Hintergrundfarbe = m_iGDIBackColor
        End Get
        Set(ByVal Value As Integer)
            m_iGDIBackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Stellt den Hintergrund als Symboldatei ein.
    ''' </summary>
    ''' <value>Name einer Bitmap Datei (.bmp).</value>
    Public WriteOnly Property Symboldatei() As String
        Set(ByVal Value As String)
            Try
                ' If the lookup or the cast throws, the previous symbol bitmap stays in place.
                ' HGAlsSymbol is then switched off so OnPaint falls back to the background color.
                m_hBGBitmapSymbol = DirectCast(GetSymbolFromCache(Value), Bitmap)
            Catch
                HGAlsSymbol = False
            End Try
        End Set
    End Property

    Public Property ArrayItem() As Integer
        Get
            Return pr_Offset_Array
        End Get
        Set(ByVal Value As Integer)
            ' Negative offsets are stored as 0, so for example -5 becomes 0.
            If Value < 0 Then Value = 0
            pr_Offset_Array = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Fordert eine Aktualisierung des Steuerelementes an.
    ''' </summary>
    ''' <remarks>Sobald sich der Istwert ändert, kommt es zu einer Neuzeichnung des Steuerelementes.</remarks>
    Public Overrides Sub Aktualisieren()
        ' Collects whether any entry changed during this pass, so that a single Invalidate at the
        ' end covers all entries.
        Dim bRedraw As Boolean = False
        ' Counts the entries whose layer bit is set in LayerSteuerwortWert; the visibility check
        ' after the loop relies on this count.
        Dim iZaehler As Integer = 0
        Dim dblTmp As Double
        ' Static locals in an instance method keep their values between calls for each control
        ' instance.
        Static LD_AnzahlMW As Integer
        ' Holds the layer word from the previous call, so a change of layer selection alone is
        ' enough to force a redraw.
        Static LayerSteuerwortWert_alt As Integer
        Try
            Dim lsg As Boolean
            For Each LD As LDInfo In Diagramme
                lsg = False
                LD.Offset = LD.Offset
                If LD.Offset > 0 Then
                    LD.Offset = LD.Offset
                End If
                ' A Dim without initializer inside a loop is not reset on each pass in VB. A
                ' display type other than 0, 1 or 2 therefore leaves the previous entry's limit in
                ' place, or 0 on the first entry.
                Dim dblMinWert As Double
                Dim dblMaxWert As Double
                Dim sngAnzMW As Short
                ' An address with bits supplies the lower limit. Otherwise the limit is the
                ' smallest value of the display type: 0 gives Short, 1 gives Int32, 2 gives
                ' Single.
                If LD.MinAdresse.BitAnzahl > 0 Then
                    dblMinWert = LesePVA(LD.MinAdresse, LD.DatenTypAnzeige)
                Else
                    Select Case LD.DatenTypAnzeige
                        Case 0
                            dblMinWert = Short.MinValue
                        Case 1
                            dblMinWert = Int32.MinValue
                        Case 2
                            dblMinWert = Single.MinValue
                    End Select
                End If
                If LD.MaxAdresse.BitAnzahl > 0 Then
                    dblMaxWert = LesePVA(LD.MaxAdresse, LD.DatenTypAnzeige)
                Else
                    Select Case LD.DatenTypAnzeige
                        Case 0
                            dblMaxWert = Short.MaxValue
                        Case 1
                            dblMaxWert = Int32.MaxValue
                        Case 2
                            dblMaxWert = Single.MaxValue
                    End Select
                End If
                ' A configured count address wins. Without one, array variables take their count
                ' from the array contents, and other types take one value per 16 bits of the
                ' address.
                If LD.PVAnzMW.BitAnzahl > 0 Then
                    sngAnzMW = LesePVA(LD.PVAnzMW)
                Else
                    Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                        Case enVariablenTyp.INTArray, enVariablenTyp.LongArray, enVariablenTyp.RealArray, _
                        enVariablenTyp.StringArray, enVariablenTyp.ByteArray, enVariablenTyp.LongRealArray, _
                        enVariablenTyp.Integer64, enVariablenTyp.LongLong, enVariablenTyp.UINTArray
                            ' The key is GR and PV, each as three digits, so GR 5 and PV 12 give
                            ' "005012". If the key is missing, sngAnzMW keeps its value from the
                            ' previous pass.
                            Dim key As String = VB.Format(LD.PVAdresse.GR, "000") & VB.Format(LD.PVAdresse.PV, "000")
                            If ht_ARRAY.ContainsKey(key) Then
                                Dim _ARRAY_Content As New ht_ARRAY_Content_Structure
                                _ARRAY_Content = DirectCast(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                                Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                                    Case enVariablenTyp.INTArray, enVariablenTyp.LongArray, enVariablenTyp.RealArray, _
                                    enVariablenTyp.UINTArray, enVariablenTyp.ByteArray
                                        ' For example, an array of length 100 with ArrayItem 10
                                        ' gives 90 values.
                                        LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length - ArrayItem
                                    Case enVariablenTyp.LongRealArray, enVariablenTyp.StringArray
                                        LD.AnzMW = _ARRAY_Content.DOUBLE_ARRAY.Length - ArrayItem
                                    Case enVariablenTyp.Integer64
                                        LD.AnzMW = _ARRAY_Content.INT64_ARRAY.Length - ArrayItem
                                End Select
                                sngAnzMW = CShort(LD.AnzMW)
                                ' The count is also capped at the upper limit that was just
                                ' determined.
                                If sngAnzMW > dblMaxWert Then sngAnzMW = CShort(dblMaxWert)
                            End If
                        Case Else
                            ' VB "/" divides as floating point and CShort rounds, so 64 bits give
                            ' 4 values and 24 bits give 2.
                            sngAnzMW = CShort(LD.PVAdresse.BitAnzahl / 16)
                    End Select
                End If
                ' Each "= ... = False" means "not equal". If any of min, max or count changed, all
                ' three are stored and a redraw is requested. The swap keeps MinWert at or below
                ' MaxWert, so the scaling in OnPaint stays positive.
                If dblMinWert = LD.MinWert = False Or dblMaxWert = LD.MaxWert = False Or sngAnzMW = LD.AnzMW = False Then
                    If dblMinWert > dblMaxWert Then
                        Dim dblTemp As Double
                        dblTemp = dblMaxWert
                        dblMaxWert = dblMinWert
                        dblMinWert = dblTemp
                    End If
                    LD.MinWert = dblMinWert
                    LD.MaxWert = dblMaxWert
                    LD.AnzMW = sngAnzMW
                    bRedraw = True
                End If
                ' Abstand is the pixel step between neighbouring points. It is only computed for
                ' entries with more than one value, because the division uses AnzMW - 1.
                If LD.AnzMW > 0 Then
                    If LD.AnzMW > 1 Then
                        Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                            Case enVariablenTyp.INTArray, enVariablenTyp.LongArray, _
                            enVariablenTyp.RealArray, enVariablenTyp.StringArray, _
                            enVariablenTyp.LongRealArray, enVariablenTyp.ByteArray, _
                            enVariablenTyp.Integer64, enVariablenTyp.LongLong, enVariablenTyp.UINTArray
                            Case Else
                                If VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp = enVariablenTyp.INT Then
                                    ' A non-array INT address wider than 32 bits cannot supply
                                    ' more values than it has 16-bit words. For example, 48 bits
                                    ' cap the count at 3.
                                    If LD.PVAdresse.BitAnzahl > 32 AndAlso LD.AnzMW > (LD.PVAdresse.BitAnzahl / 16) Then
                                        LD.AnzMW = CInt(LD.PVAdresse.BitAnzahl / 16)
                                    End If
                                End If
                        End Select
                        ' The count is capped at the available pixels so the step is at least one
                        ' pixel. The 3D border takes 6 pixels; for example, Width 106 with 51
                        ' values gives (106-6)/50 = 2 pixels per step.
                        Select Case LD.Orientierung
                            Case EnDiaOrientierung.ZeigerunterWert_hs, EnDiaOrientierung.ZeigerimWert_re
                                If Darstellung_3D = True Then
                                    If LD.AnzMW > Width - 6 Then LD.AnzMW = Width - 6
                                    LD.Abstand = (Width - 6) / (LD.AnzMW - 1)
                                Else
                                    If LD.AnzMW > Width Then LD.AnzMW = Width
                                    LD.Abstand = Width / (LD.AnzMW - 1)
                                End If
                            Case EnDiaOrientierung.ZeigerunterWert_ob, EnDiaOrientierung.ZeigerimWert_un
                                If Darstellung_3D = True Then
                                    If LD.AnzMW > Height - 6 Then LD.AnzMW = Height - 6
                                    LD.Abstand = (Height - 6) / (LD.AnzMW - 1)
                                Else
                                    If LD.AnzMW > Height - 2 Then LD.AnzMW = Height - 2
                                    LD.Abstand = (Height - 2) / (LD.AnzMW - 1)
                                End If
                        End Select
                    Else
                        ' A single value gets the whole width as its step.
                        LD.Abstand = Width
                    End If
                End If
                ' This branch reads from ht_ARRAY. Every other variable type goes to Case Else,
                ' which reads consecutive addresses.
                Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                    Case enVariablenTyp.INTArray, enVariablenTyp.LongArray, enVariablenTyp.RealArray, enVariablenTyp.UINTArray
                        Dim key As String = VB.Format(LD.PVAdresse.GR, "000") & VB.Format(LD.PVAdresse.PV, "000")
                        Dim _ARRAY_Content As New ht_ARRAY_Content_Structure
                        If ht_ARRAY.ContainsKey(key) Then
                            _ARRAY_Content = DirectCast(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                            ' With a configured count, the count is only trimmed so it fits in
                            ' INT_ARRAY from ArrayIndex on.
                            If LD.PVAnzMW.BitAnzahl > 0 Then
                                Select Case LD.DatenTypAnzeige
                                    Case 0 'Integer (16 Bit)
                                        If LD.PVAdresse.ArrayIndex > 0 AndAlso LD.AnzMW + LD.PVAdresse.ArrayIndex > _ARRAY_Content.INT_ARRAY.Length Then
                                            LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length - LD.PVAdresse.ArrayIndex
                                        End If
                                        If LD.AnzMW > _ARRAY_Content.INT_ARRAY.Length Then LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length
                                    Case 1, 2 'Long & Real (32 Bit)
                                        ' 32-bit values take two INT_ARRAY slots each. For
                                        ' example, length 20, ArrayIndex 4 and 10 values need 24
                                        ' slots, so the count drops to 10 - 2 = 8.
                                        If LD.PVAdresse.ArrayIndex > 0 AndAlso LD.AnzMW * 2 + LD.PVAdresse.ArrayIndex > _ARRAY_Content.INT_ARRAY.Length Then
                                            LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length \ 2 - LD.PVAdresse.ArrayIndex \ 2
                                        End If
                                        If LD.AnzMW > _ARRAY_Content.INT_ARRAY.Length \ 2 Then LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length \ 2
                                End Select
                            Else
                                ' Without a count address, the array decides the count: its
                                ' length, minus the start index, halved for 32-bit display types.
                                Select Case LD.DatenTypAnzeige
                                    Case 0 'Integer (16 Bit)
                                        LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length
                                        If LD.PVAdresse.ArrayIndex > 0 Then LD.AnzMW -= LD.PVAdresse.ArrayIndex
                                    Case 1, 2 'Long & Real (32 Bit)
                                        LD.AnzMW = _ARRAY_Content.INT_ARRAY.Length \ 2
                                        If LD.PVAdresse.ArrayIndex > 0 Then LD.AnzMW -= LD.PVAdresse.ArrayIndex \ 2
                                End Select
                            End If

                            ' The count has changed here, so the pixel cap and the step are
                            ' recomputed with the same margins as above.
                            Select Case LD.Orientierung
                                Case EnDiaOrientierung.ZeigerunterWert_hs, EnDiaOrientierung.ZeigerimWert_re
                                    If Darstellung_3D = True Then
                                        If LD.AnzMW > Width - 6 Then LD.AnzMW = Width - 6
                                        LD.Abstand = (Width - 6) / (LD.AnzMW - 1)
                                    Else
                                        If LD.AnzMW > Width - 2 Then LD.AnzMW = Width - 2
                                        LD.Abstand = (Width - 2) / (LD.AnzMW - 1)
                                    End If
                                Case EnDiaOrientierung.ZeigerunterWert_ob, EnDiaOrientierung.ZeigerimWert_un
                                    If Darstellung_3D = True Then
                                        If LD.AnzMW > Height - 6 Then LD.AnzMW = Height - 6
                                        LD.Abstand = (Height - 6) / (LD.AnzMW - 1)
                                    Else
                                        If LD.AnzMW > Height - 2 Then LD.AnzMW = Height - 2
                                        LD.Abstand = (Height - 2) / (LD.AnzMW - 1)
                                    End If
                            End Select

                            If LD.AnzMW < 0 Then LD.AnzMW = 0
                            ' The arrays of each chart are resized whenever their length differs
                            ' from its count. LD_AnzahlMW keeps the count of the last array chart.
                            ' Preserve keeps the existing values; a resize forces a redraw, so
                            ' values cut off by a shrunk count are no longer drawn.
                            If LD.Messwerte Is Nothing OrElse LD.Messwerte.Length <> LD.AnzMW OrElse LD.Messwerte_Kopie Is Nothing OrElse LD.Messwerte_Kopie.Length <> LD.AnzMW Then
                                LD_AnzahlMW = LD.AnzMW
                                bRedraw = True
                                ReDim Preserve LD.Messwerte_Kopie(LD.AnzMW - 1)
                                ReDim Preserve LD.Messwerte(LD.AnzMW - 1)
                            End If
                            ' ReDim Preserve on an array that is Nothing creates a new array. The
                            ' steps below make sure both arrays exist and hold at least AnzMW
                            ' entries before the read loop indexes them.
                            If LD.Messwerte Is Nothing Then ReDim Preserve LD.Messwerte(LD.AnzMW - 1)
                            If LD.Messwerte_Kopie Is Nothing Then ReDim Preserve LD.Messwerte_Kopie(LD.AnzMW - 1)
                            If Not LD.Messwerte_Kopie Is Nothing Then
                                If LD.Messwerte.Length > LD.Messwerte_Kopie.Length Then
                                    bRedraw = True
                                    ReDim Preserve LD.Messwerte_Kopie(LD.AnzMW - 1)
                                End If
                            Else
                                ReDim Preserve LD.Messwerte_Kopie(LD.AnzMW - 1)
                                bRedraw = True
                            End If
                            If LD.AnzMW > LD.Messwerte.Length Then ReDim Preserve LD.Messwerte(LD.AnzMW - 1)
                            If LD.AnzMW > LD.Messwerte_Kopie.Length Then ReDim Preserve LD.Messwerte_Kopie(LD.AnzMW - 1)

                            Dim index As Integer
                            ' Each pass produces one raw value, turns it into an engineering
                            ' value, and compares it with the copy from the last pass.
                            For index = 0 To LD.AnzMW - 1
                                Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                                    Case enVariablenTyp.INTArray, enVariablenTyp.LongArray, enVariablenTyp.RealArray, enVariablenTyp.UINTArray, enVariablenTyp.ByteArray
                                        Select Case LD.DatenTypAnzeige
                                            Case 0 'Integer (16 Bit)
                                                ' If the index runs past the end of the array,
                                                ' dblTmp keeps the value of the previous point.
                                                If index + LD.PVAdresse.ArrayIndex < _ARRAY_Content.INT_ARRAY.Length Then
                                                    dblTmp = _ARRAY_Content.INT_ARRAY(index + LD.PVAdresse.ArrayIndex)
                                                End If
                                            Case 1, 2 'Long & Real (32 Bit)
                                                Dim tmpAdr As PVADR
                                                ' A 32-bit value occupies two array slots, so the
                                                ' element index is doubled. For example, index 3
                                                ' with ArrayIndex 4 reads from slot 10.
                                                tmpAdr.GR = LD.PVAdresse.GR : tmpAdr.PV = LD.PVAdresse.PV : tmpAdr.Offset = LD.PVAdresse.Offset : tmpAdr.BitAnzahl = 32 : tmpAdr.ArrayIndex = index * 2 + LD.PVAdresse.ArrayIndex
                                                dblTmp = LesePVA(tmpAdr, LD.DatenTypAnzeige)
                                        End Select
                                    Case enVariablenTyp.LongRealArray, enVariablenTyp.StringArray
                                        ' Double arrays use the control-wide ArrayItem offset
                                        ' instead of the entry's ArrayIndex.
                                        dblTmp = _ARRAY_Content.DOUBLE_ARRAY(index + ArrayItem)
                                    Case enVariablenTyp.LongLong, enVariablenTyp.Integer64
                                End Select

                                If LD.Faktor <> 1 Then LD.Faktor = LD.Faktor
                                ' The engineering value is raw * Faktor + Offset, clamped to the
                                ' limits. For example, raw 50 with Faktor 0.5 and Offset 10 gives
                                ' 35, which a MaxWert of 30 then clamps to 30.
                                dblTmp *= LD.Faktor
                                dblTmp += LD.Offset
                                If dblTmp < LD.MinWert Then dblTmp = LD.MinWert
                                If dblTmp > LD.MaxWert Then dblTmp = LD.MaxWert
                                Try
                                    LD.Messwerte(index) = Convert.ToDouble(dblTmp)
                                Catch ex As Exception
                                    index = index
                                    dblTmp = dblTmp
                                End Try

                                Try
                                    ' Messwerte_Kopie holds the values of the previous pass, so
                                    ' only a real change triggers a redraw.
                                    If LD.Messwerte(index) <> LD.Messwerte_Kopie(index) Then
                                        LD.Messwerte_Kopie(index) = LD.Messwerte(index)
                                        bRedraw = True
                                    End If
                                Catch ex As Exception
                                    index = index
                                    dblTmp = dblTmp
                                End Try
                            Next index
                        End If
                    Case Else
                        ' ReDim without Preserve gives a fresh array on every call. The copy array
                        ' keeps its contents unless the length changed, so change detection still
                        ' works.
                        ReDim LD.Messwerte(LD.AnzMW - 1)
                        If Not LD.Messwerte_Kopie Is Nothing Then
                            If LD.Messwerte.Length <> LD.Messwerte_Kopie.Length Then
                                bRedraw = True
                                ReDim LD.Messwerte_Kopie(LD.AnzMW - 1)
                            End If
                        Else
                            ReDim LD.Messwerte_Kopie(LD.AnzMW - 1)
                            bRedraw = True
                        End If

                        ' pvaTmp walks the addresses value by value. Its width comes from the
                        ' variable type first, and display types 1 and 2 then force 32 bits.
                        Dim pvaTmp As PVADR = LD.PVAdresse
                        pvaTmp.BitAnzahl = 16
                        Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                            Case enVariablenTyp.Long
                                pvaTmp.BitAnzahl = 32
                            Case enVariablenTyp.Real
                                pvaTmp.BitAnzahl = 32
                            Case enVariablenTyp.Bool
                                pvaTmp.BitAnzahl = 8
                            Case enVariablenTyp.Bit
                                pvaTmp.BitAnzahl = 1
                            Case enVariablenTyp.INT
                                If LD.PVAdresse.BitAnzahl = 32 Then
                                    pvaTmp.BitAnzahl = 32
                                End If
                            Case Else
                                pvaTmp.BitAnzahl = 16
                        End Select
                        Select Case LD.DatenTypAnzeige
                            Case 0
                            Case 1
                                pvaTmp.BitAnzahl = 32
                            Case 2
                                pvaTmp.BitAnzahl = 32
                        End Select

                        Dim iIndex As Integer
                        For iIndex = 0 To LD.AnzMW - 1
                            ' The read function is chosen by variable type. An INT address
                            ' declared with 32 bits is read through the 32-bit path.
                            Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                                Case enVariablenTyp.Long
                                    dblTmp = LesePV32Real(pvaTmp)
                                Case enVariablenTyp.Real
                                    dblTmp = LesePV32(pvaTmp)
                                Case enVariablenTyp.UINT
                                    dblTmp = LesePV32(pvaTmp)
                                Case enVariablenTyp.ULong
                                    dblTmp = LesePV32Real(pvaTmp)
                                Case enVariablenTyp.INT
                                    If LD.PVAdresse.BitAnzahl = 32 Then
                                        dblTmp = LesePV32Real(pvaTmp)
                                    Else
                                        dblTmp = LesePV16(pvaTmp)
                                    End If
                                Case Else
                                    dblTmp = LesePV16(pvaTmp)
                            End Select
                            dblTmp *= LD.Faktor
                            dblTmp += LD.Offset
                            ' The address advances by the size of one value. With display type 0
                            ' the step depends on the variable type (Long and Real 2, ULong and
                            ' UINT 4, 32-bit INT 2, others 1). Display types 1 and 2 always step
                            ' 2.
                            Select Case LD.DatenTypAnzeige
                                Case 0
                                    Select Case VDF(LD.PVAdresse.GR, LD.PVAdresse.PV).VariablenTyp
                                        Case enVariablenTyp.Long
                                            pvaTmp.PV += 2
                                        Case enVariablenTyp.Real
                                            pvaTmp.PV += 2
                                        Case enVariablenTyp.ULong
                                            pvaTmp.PV += 4
                                        Case enVariablenTyp.UINT
                                            pvaTmp.PV += 4
                                        Case enVariablenTyp.INT
                                            If LD.PVAdresse.BitAnzahl = 32 Then
                                                pvaTmp.PV += 2
                                            Else
                                                pvaTmp.PV += 1
                                            End If
                                        Case Else
                                            pvaTmp.PV += 1
                                    End Select
                                Case 1
                                    pvaTmp.PV += 2
                                Case 2
                                    pvaTmp.PV += 2
                            End Select
                            ' PV wraps after 255 into the next GR. For example, PV 254 plus 2
                            ' becomes PV 0 in GR + 1.
                            If pvaTmp.PV > 255 Then
                                pvaTmp.PV = 0 : pvaTmp.GR += 1
                            End If
                            If dblTmp < LD.MinWert Then dblTmp = LD.MinWert
                            If dblTmp > LD.MaxWert Then dblTmp = LD.MaxWert
                            LD.Messwerte(iIndex) = dblTmp
                            If LD.Messwerte(iIndex) <> LD.Messwerte_Kopie(iIndex) Then
                                LD.Messwerte_Kopie(iIndex) = LD.Messwerte(iIndex)
                                bRedraw = True
                            End If
                        Next iIndex

                End Select
                Dim iLayerNR As Integer = LD.LayerNR
                ' Tests the entry's bit in the layer word. For example, LayerNR 3 checks the value
                ' 8.
                If CInt(LayerSteuerwortWert And 2 ^ iLayerNR) > 0 Then iZaehler += 1
                LD = Nothing
            Next

            'Wenn mindestens ein Element im Array "Diagramme" eingeblendet wird, soll das Horn eingeblendet werden.
            If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                ' These checks only run for a 16-bit layer word. A changed layer word, or a change
                ' of Visible, both force a redraw.
                If LayerSteuerwortWert_alt <> LayerSteuerwortWert Then LayerSteuerwortWert_alt = LayerSteuerwortWert : bRedraw = True
                If iZaehler = 0 Then 'Wenn kein LD eingeblendet ist,
                    If Visible = True Then Visible = False : bRedraw = True 'soll das Horn ausgeblendet werden.
                Else 'Wenn mindestens an einem LY ein LD eingeblendet ist, soll das Horn eingeblendet werden.
                    If Visible = False Then Visible = True : bRedraw = True
                End If
            End If
            ' A change of the inherited invalid flag invalidates the control regardless of
            ' bRedraw.
            If ValueIsInvalid_Changed = True Then Invalidate()
            If bRedraw = True Then
                'Redraw all LineDiagramme if Bin... is finished
                If BinAmLayerAktualisieren Then Return
                Invalidate()
            End If
        Catch ex As Exception
            Dim strInfo As String = ""
            strInfo = ex.ToString
            strInfo = strInfo
            ' The error goes to CFehlerBehandlung only once per control. The entry being processed
            ' keeps whatever it had been given before the exception.
            If m_bFehlerAktualisieren = False Then
                Dim fVar As New CFehlerVariablen
                CFehlerBehandlung.FehlerBehandeln(ex, "LinienDiagramm:Aktualisieren", fVar, False, False)
                m_bFehlerAktualisieren = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Paints everything into m_bmpOff first and then copies it to the screen in one call. Any
    ''' exception switches to a plain fallback image in the Catch block.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Clear_Active Then Return
        If m_Aktualisieren = False Then Return
        Try
            Dim iFeldNr = Feldnummer
            iFeldNr = iFeldNr
            Dim bRedrawBG As Boolean = False
            ' These statics keep the last painted position. A move sets bRedrawBG because the
            ' transparent background is cut out at the control's Left and Top.
            Static L As Integer = Me.Left
            Static T As Integer = Me.Top
            If L <> Me.Left Then L = Me.Left : bRedrawBG = True
            If T <> Me.Top Then T = Me.Top : bRedrawBG = True

            ' If creating the bitmap fails, m_bmpOff stays Nothing, Graphics.FromImage then
            ' throws, and the fallback drawing in Catch runs.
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
                    bRedrawBG = True
                End If
            End If
            Dim gr As Graphics = Graphics.FromImage(m_bmpOff)
            ' The transparent background is fetched again only after a move or a resize; otherwise
            ' the stored Hintergrundbild is reused.
            If Transparent = True AndAlso bRedrawBG = True Then
                Me.Hintergrundbild = fr.GetTransparentBackground4Control(Me)
            End If
            If Transparent = True AndAlso Not Me.Hintergrundbild Is Nothing Then
                ' The source rectangle is the control's bounds, so the background image is
                ' addressed in the parent's coordinates.
                If Not Me.Hintergrundbild Is Nothing Then gr.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            Else
                If Me.HGAlsSymbol = False Then
                    ' Unpacks the GDI color: the low byte is red, the second green, the third
                    ' blue.
                    gr.Clear(Color.FromArgb(Me.Hintergrundfarbe And &HFF, Me.Hintergrundfarbe \ &H100 And &HFF, Me.Hintergrundfarbe \ &H10000 And &HFF))
                Else
                    gr.DrawImage(m_hBGBitmapSymbol, 0, 0)
                End If
            End If

            Dim bLayerVisible As Boolean
            For Each LD As LDInfo In Diagramme
                ' Without a 16-bit layer word every entry counts as visible; otherwise the entry's
                ' bit in LayerSteuerwortWert decides.
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    Dim iLayerNR As Integer = LD.LayerNR
                    If CInt(LayerSteuerwortWert And 2 ^ iLayerNR) > 0 Then
                        bLayerVisible = True
                    Else
                        bLayerVisible = False
                    End If
                Else
                    bLayerVisible = True
                End If
                ' Layer-Makierung wenn Neutral Mode
                If LD.StatusAdresse.BitAnzahl > 0 Then
                    Dim iStatus As Integer = LesePV16(LD.StatusAdresse)
                    ' Bit 4 in the status word hides the entry even when its layer is switched on.
                    If iStatus And 4 Then bLayerVisible = False
                End If

                If bLayerVisible = True Then ' Layer ist im Layersteuerwort aktiv geschaltet
                    Dim col As Color = Color.FromArgb(LD.VGFarbe And &HFF, LD.VGFarbe \ &H100 And &HFF, LD.VGFarbe \ &H10000 And &HFF)
                    ' The pen is one pixel wider than Linienbreite and is disposed after each
                    ' entry.
                    Dim pen As New Pen(col, LD.Linienbreite + 1)
                    ' An entry with neither a count address nor values is drawn as a straight
                    ' centre line: horizontal for the _hs and _re orientations, vertical for _ob
                    ' and _un.
                    If LD.PVAnzMW.BitAnzahl = 0 And LD.AnzMW = 0 Then
                        Select Case LD.Orientierung
                            Case EnDiaOrientierung.ZeigerunterWert_hs, EnDiaOrientierung.ZeigerimWert_re
                                gr.DrawLine(pen, 0, CInt(Me.Height / 2), Me.Width, CInt(Me.Height / 2))
                            Case EnDiaOrientierung.ZeigerunterWert_ob, EnDiaOrientierung.ZeigerimWert_un
                                gr.DrawLine(pen, CInt(Me.Width / 2), 0, CInt(Me.Width / 2), Me.Height)
                        End Select
                    Else
                        If Not LD.Messwerte Is Nothing AndAlso LD.Messwerte.Length > 0 Then
                            Dim Points(LD.Messwerte.Length - 1) As Point
                            ' DrawLines needs at least two points, so a single value draws
                            ' nothing.
                            If Points.Length > 1 Then
                                Dim i As Integer
                                For i = 0 To LD.Messwerte.Length - 1
                                    Select Case LD.Orientierung
                                        Case EnDiaOrientierung.ZeigerunterWert_hs, EnDiaOrientierung.ZeigerimWert_re
                                            If Darstellung_3D = True Then
                                                ' Point 0 sits at the right edge and later points
                                                ' move left by Abstand. The 3D case starts 4 pixels
                                                ' in.
                                                Points(i).X = Me.Width - 4 - i * LD.Abstand
                                            Else
                                                Points(i).X = Me.Width - i * LD.Abstand
                                            End If
                                            ' A zero range would divide by zero, so the value
                                            ' coordinate then stays 0.
                                            If LD.MaxWert - LD.MinWert = 0 = False Then
                                                If Darstellung_3D = True And Me.Height > 6 Then
                                                    ' The value's fraction of the range is scaled onto
                                                    ' the height minus the border and flipped so larger
                                                    ' values go up. For example, range 0 to 100, value
                                                    ' 25 and Height 106 give 106 - 25 - 3 = 78.
                                                    Points(i).Y = Me.Height - CInt(System.Math.Abs((LD.Messwerte(i) - LD.MinWert) / (LD.MaxWert - LD.MinWert)) * (Me.Height - 6)) - 3
                                                Else
                                                    Points(i).Y = Me.Height - CInt(System.Math.Abs((LD.Messwerte(i) - LD.MinWert) / (LD.MaxWert - LD.MinWert)) * Me.Height)
                                                End If
                                                If Points(i).Y < 0 Then Points(i).Y = 0
                                            End If
                                            ' ZeigerimWert_re mirrors X so point 0 starts at the
                                            ' left. For example, X 102 at Width 106 becomes 4.
                                            If LD.Orientierung = EnDiaOrientierung.ZeigerimWert_re Then
                                                If Darstellung_3D = True Then
                                                    Points(i).X = Me.Width - Points(i).X
                                                Else
                                                    Points(i).X = Me.Width - 2 - Points(i).X
                                                End If
                                            End If
                                        Case EnDiaOrientierung.ZeigerunterWert_ob, EnDiaOrientierung.ZeigerimWert_un
                                            If Darstellung_3D = True Then
                                                ' Vertical orientations place point 0 at the bottom
                                                ' and step upward, while the value sets X instead of
                                                ' Y.
                                                Points(i).Y = Me.Height - 4 - i * LD.Abstand
                                            Else
                                                Points(i).Y = Me.Height - i * LD.Abstand
                                            End If
                                            If LD.MaxWert - LD.MinWert = 0 = False Then
                                                If Darstellung_3D = True And Me.Width > 6 Then
                                                    Points(i).X = Me.Width - CInt(System.Math.Abs((LD.Messwerte(i) - LD.MinWert) / (LD.MaxWert - LD.MinWert)) * (Me.Width - 6)) - 3
                                                Else
                                                    Points(i).X = Me.Width - CInt(System.Math.Abs((LD.Messwerte(i) - LD.MinWert) / (LD.MaxWert - LD.MinWert)) * Me.Width)
                                                End If
                                                If Points(i).X < 0 Then Points(i).X = 0
                                            End If
                                            ' ZeigerimWert_un mirrors Y the same way
                                            ' ZeigerimWert_re mirrors X.
                                            If LD.Orientierung = EnDiaOrientierung.ZeigerimWert_un Then
                                                If Darstellung_3D = True Then
                                                    Points(i).Y = Me.Height - Points(i).Y
                                                Else
                                                    Points(i).Y = Me.Height - 2 - Points(i).Y
                                                End If
                                            End If
                                    End Select
                                    ' Negative coordinates from rounding or mirroring are pulled
                                    ' back to the edge.
                                    If Points(i).X < 0 Then Points(i).X = 0
                                    If Points(i).Y < 0 Then Points(i).Y = 0
                                Next i
                                gr.DrawLines(pen, Points)
                            End If
                            Points = Nothing
                        End If
                    End If
                    pen.Dispose() : pen = Nothing : col = Nothing
                End If
                LD = Nothing
            Next
            If Darstellung_3D = True Then
                ' The border is drawn last so no line paints over it.
                Draw3DBorder(Me, gr, 0)
            End If
            e.Graphics.DrawImage(m_bmpOff, 0, 0)
            gr.Dispose()
            gr = Nothing
        Catch ex As Exception
            ' Fallback image: background color, plus a hand-drawn two-pixel border (dark top and
            ' left, light bottom and right) when 3D is on.
            Dim bmpOff As New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)
            Dim off As Graphics = Graphics.FromImage(bmpOff)
            off.Clear(Color.FromArgb(Me.Hintergrundfarbe And &HFF, Me.Hintergrundfarbe \ &H100 And &HFF, Me.Hintergrundfarbe \ &H10000 And &HFF))
            If Me.Darstellung_3D = True Then
                Dim penDark As New Pen(SystemColors.ControlDark)
                Dim penLight As New Pen(SystemColors.ControlLight)
                off.DrawLine(penDark, 0, 0, Me.Width - 1, 0)
                off.DrawLine(penDark, 1, 1, Me.Width - 2, 1)
                off.DrawLine(penDark, 0, 0, 0, Me.Height - 1)
                off.DrawLine(penDark, 1, 1, 1, Me.Height - 2)
                off.DrawLine(penLight, Me.Width - 1, 0, Me.Width - 1, Me.Height)
                off.DrawLine(penLight, Me.Width - 2, 1, Me.Width - 2, Me.Height - 1)
                off.DrawLine(penLight, 0, Me.Height - 1, Me.Width, Me.Height - 1)
                off.DrawLine(penLight, 1, Me.Height - 2, Me.Width - 1, Me.Height - 2)
                penLight.Dispose()
                penDark.Dispose()
            End If
            e.Graphics.DrawImage(bmpOff, 0, 0)
            off.Dispose()
            bmpOff.Dispose()
            ' As in Aktualisieren, only the first failure is reported; the fallback image is still
            ' drawn every time.
            If m_bFehlerOnPaint = False Then
                Dim fVar As New CFehlerVariablen
                CFehlerBehandlung.FehlerBehandeln(ex, "LinienDiagramm:OnPaint", fVar, False, False)
                m_bFehlerOnPaint = True
            End If
        End Try
    End Sub

    'Neuzeichnen muss durch -> OnPaint stattfinden
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Frees the off-screen bitmap and the GDI handles through the platform's API, then empties the
    ''' chart list. Errors are swallowed, but MyBase.Dispose always runs in Finally.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not IsNothing(m_bmpOff) Then
                m_bmpOff.Dispose()
                m_bmpOff = Nothing
            End If
            ' Windows CE and desktop Windows use separate GDI wrappers, so the platform check
            ' picks the matching DeleteObject.
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                GDIWinCE.DeleteObject(m_hBGBitmap)
                GDIWinCE.DeleteObject(m_penHighlight)
                GDIWinCE.DeleteObject(m_penBorder)
            Else
                GDIWin32.DeleteObject(m_hBGBitmap)
                GDIWin32.DeleteObject(m_penHighlight)
                GDIWin32.DeleteObject(m_penBorder)
            End If
            m_HGFarbe = Nothing
            m_LDList.Clear()
            m_LDList = Nothing
            GC.SuppressFinalize(Me)
        Catch
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' Hands every mouse-up on the control, with its event data, to SetzeSystemEreignisMaustaste.
    ''' </summary>
    Private Sub CLinienDiagramm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        SetzeSystemEreignisMaustaste(e)
    End Sub
End Class
