''' <summary>
''' An owner-drawn grid control built on COwnerDrawnList, whose Items are TabRow objects holding
''' Cell objects, with row 0 and column 0 serving as the header line and header column. Callers set
''' it up with TabInit or TabShowDataTable, then fill and style it through the Tab methods, which
''' address cells by index into Items and ColumnWidths. OnPaint renders each visible cell into its
''' own bitmap, composes the cells in the OffScreen buffer and copies the result to the screen,
''' always drawing the header line at the top and the header column at the left edge. Neuzeichnen
''' gates painting, so a batch of updates can run while it is False and then be shown at once by
''' setting it True. Mouse presses select a row and column, and a second press within 250 ms acts as
''' a double click that can write the row index through SchreibePVA, close the control in
''' selection-list mode, or open an editor for an editable cell.
''' </summary>
Public Class CTabelle
    Inherits COwnerDrawnList


#Region "Declarations"
    ''' <summary>
    ''' First column index that TabInit gives the default width of 50; column 0 before it is the
    ''' header column and gets 30.
    ''' </summary>
    Private Const ColumnLeft As Int32 = 1

    Private m_3DDarst As Boolean
    Private m_imageList As System.Windows.Forms.ImageList = Nothing
    Private wrapText As Boolean = False
    Private imageAttr As New System.Drawing.Imaging.ImageAttributes()

    ''' <summary>
    ''' Row count that TabInit settles on after clamping, header row included; TabShowDataTable
    ''' sizes its loops with it, and only TabInit changes it, so it does not follow TabInsRow or
    ''' TabDelRow.
    ''' </summary>
    Private m_iNumRows As Integer = 2
    Private m_bZeilenHöheFix As Boolean = False
    Private m_bSpaltenBreiteFix As Boolean = False
    ''' <summary>
    ''' Set by TabInit; TabWriteCel does nothing until this is True.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' Mode passed to TabInit; the value 1 makes mouse presses raise AuswahllisteMouseDown and
    ''' makes a double click hide the control.
    ''' </summary>
    Private m_iModus As Integer = 0

    ''' <summary>
    ''' Environment.TickCount of the last recorded press, compared in OnMouseDown against the 250 ms
    ''' double-click window.
    ''' </summary>
    Private m_iLastClick As Integer = 0
    Private m_iLastClickedItemIndex As Integer = -1

    ''' <summary>
    ''' While False, OnPaint and DrawAlignedText draw nothing and the Tab methods store their data
    ''' without repainting; setting the Neuzeichnen property to True redraws everything once.
    ''' </summary>
    Private m_bNeuzeichnen As Boolean = True
    ''' <summary>
    ''' True: a press that changes the selection writes SelectedIndex through SchreibePVA at once;
    ''' False: that write happens only on a double click, in OnItemDoubleClicked.
    ''' </summary>
    Private m_singleClickPV As Boolean = False
#End Region


#Region "Events"
    ''' <summary>
    ''' Raised on every mouse press while Modus is 1, before any hit testing, even on the header
    ''' line.
    ''' </summary>
    Public Event AuswahllisteMouseDown(ByVal FeldNr As Int32)
    ''' <summary>
    ''' Raised each time this class itself turns a hidden control visible, after the layer test
    ''' allows it.
    ''' </summary>
    Public Event OnVisible(ByVal FeldNr As Int32)
#End Region


#Region "COLOR DECLARATIONS"
    ''' <summary>
    ''' Copied into every cell outside row 0 and column 0 when TabInit or TabInsRow creates the
    ''' cell, so later changes only affect cells created afterwards.
    ''' </summary>
    Public HGFarbeVerschiebbar As Color
    Public VGFarbeVerschiebbar As Color

    ''' <summary>
    ''' Also copied into header cells at creation, but OnPaint fills every header cell with the
    ''' current HGFarbeFest and draws the header column text of unselected rows in VGFarbeFest, so
    ''' these take effect at the next paint.
    ''' </summary>
    Public HGFarbeFest As Color = System.Drawing.SystemColors.ControlDark
    Public VGFarbeFest As Color = System.Drawing.SystemColors.ControlText

    ''' <summary>
    ''' HGFarbeRand fills the whole buffer before the cells are drawn and so shows wherever rows and
    ''' columns end; VGFarbeRand outlines every cell.
    ''' </summary>
    Public HGFarbeRand As Color = System.Drawing.SystemColors.InactiveBorder
    Public VGFarbeRand As Color = System.Drawing.SystemColors.ActiveBorder

    ''' <summary>
    ''' Used at paint time for the data cells of the selected row; its header column cell keeps the
    ''' HGFarbeFest background and gets CalcTextColor(Highlight) as its text color.
    ''' </summary>
    Public HGFarbeMarkierung As Color = System.Drawing.SystemColors.Highlight
    Public VGFarbeMarkierung As Color = System.Drawing.SystemColors.HighlightText
#End Region

#Region "NEUZEICHNEN PROP"
    ''' <summary>
    ''' Setting True makes a hidden control visible (subject to the layer test), recomputes the
    ''' scroll sizes and repaints synchronously; setting False only stores the flag.
    ''' </summary>
    Public Property Neuzeichnen() As Boolean
        Get
            Return m_bNeuzeichnen
        End Get
        Set(ByVal value As Boolean)
            m_bNeuzeichnen = value
            If m_bNeuzeichnen Then
                If Not Visible Then
                    ' With a 16-bit layer word, the control is shown only when bit number LayerNR
                    ' of LayerSteuerwortWert is set, e.g. LayerNR 3 tests the value 8; with any
                    ' other width it is shown unconditionally. The same test recurs in
                    ' TabWriteCel, TabInsRow, TabWriteRow and TabShowDataTable.
                    If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                        If LayerSteuerwortWert And System.Math.Pow(2, LayerNR) Then
                            Visible = True
                            RaiseEvent OnVisible(Feldnummer)
                        End If
                    Else
                        Visible = True
                        RaiseEvent OnVisible(Feldnummer)
                    End If
                End If
                InitScrollSizes()
                Invalidate()
                Refresh()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Modus aus TabInit: 0 normale Tabelle, 1 Auswahlliste (wird erst auf Abruf gezeigt und
    ''' mit ESC oder Doppelklick geschlossen).
    ''' </summary>
    Public Enum Modes
        [READONLY] = 0
        Anzeige = 1
        Bedienen = 1
    End Enum

#Region "Readonly Properties"
    Public ReadOnly Property Modus() As Int32
        Get
            Return m_iModus
        End Get
    End Property

    Public ReadOnly Property isInited() As Boolean
        Get
            Return m_bInitialized
        End Get
    End Property

#End Region

#Region "Properties"

    Public Property SingleClickPV() As Boolean
        Get
            Return m_singleClickPV
        End Get
        Set(ByVal value As Boolean)
            m_singleClickPV = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Subscribes the control's own SelectedIndexChanged handler; Dispose removes the same handler
    ''' again.
    ''' </summary>
    Public Sub New()
        System.GC.Collect()
        AddHandler SelectedIndexChanged, AddressOf OnSelectedIndexChanged

        Dim gfx As System.Drawing.Graphics = Me.CreateGraphics()

        Dim fNFont As System.Drawing.Font = New System.Drawing.Font(Me.Font.Name, 10, FontStyle.Bold)
        Dim iFontHeight As Int32 = CInt(gfx.MeasureString("A", fNFont).Height * 1.1)

        fNFont.Dispose()
        gfx.Dispose()
    End Sub

    Public Overrides Sub Aktualisieren()

    End Sub

    ''' <summary>
    ''' Draws Text into bmpCell at one of nine positions selected by Align (0 to 8 as commented
    ''' below, 9 as automatic), measuring with g but drawing through a Graphics created on the
    ''' bitmap and disposed in the Finally block.
    ''' </summary>
    Private Sub DrawAlignedText(ByVal Text As String, ByVal _Font As Font, ByVal Align As Int32, ByVal TextColor As Color, ByVal g As Graphics, ByRef bmpCell As Bitmap)
        Dim xPos As Int32 = 0
        Dim yPos As Int32 = 0
        Dim s As SizeF

        If Not m_bNeuzeichnen Then Return

        Dim bmpGFX As Graphics = Graphics.FromImage(bmpCell)
        Dim br As SolidBrush = Nothing

        Try
            ' Automatic alignment: numeric text such as "12.5" goes to RightMiddle (7), anything
            ' else to LeftMiddle (1).
            If Align = 9 Then
                If IsNumeric(Text) Then
                    Align = 7
                Else
                    Align = 1
                End If
            End If

            ' The size is measured on the caller's Graphics, so positions depend on that device's
            ' metrics, not on the bitmap's.
            s = g.MeasureString(Text, _Font)


            ' Positions are computed from cell and text size; e.g. a 50x20 cell with text
            ' measuring 30x12 gives CenterMiddle x = 25 - 15 = 10, y = 10 - 6 = 4, and RightMiddle
            ' x = CInt(50 - 30) - 1 = 19. Align values outside 0 to 8 keep x = 0, y = 0.
            Select Case Align
                Case 0 ' LeftTop
                    xPos = 1
                    yPos = 0

                Case 1 ' LeftMiddle
                    xPos = 1
                    yPos = CInt((bmpCell.Height / 2) - (s.Height / 2))

                Case 2 ' LeftBottom
                    xPos = 1
                    yPos = CInt(bmpCell.Height - s.Height)

                Case 3 ' CenterTop
                    xPos = CInt((bmpCell.Width / 2) - (s.Width / 2))
                    yPos = 0

                Case 4 ' CenterMiddle
                    xPos = CInt((bmpCell.Width / 2) - (s.Width / 2))
                    yPos = CInt((bmpCell.Height / 2) - (s.Height / 2))

                Case 5 ' CenterBottom
                    xPos = CInt((bmpCell.Width / 2) - (s.Width / 2))
                    yPos = CInt(bmpCell.Height - s.Height)

                Case 6 ' RightTop
                    ' The right cases subtract 1 pixel, mirroring the 1-pixel inset of the left
                    ' cases.
                    xPos = CInt(bmpCell.Width - s.Width) - 1
                    yPos = 0

                Case 7 ' RightMiddle
                    xPos = CInt(bmpCell.Width - s.Width) - 1
                    yPos = CInt((bmpCell.Height / 2) - (s.Height / 2))

                Case 8 ' RightBottom
                    xPos = CInt(bmpCell.Width - s.Width) - 1
                    yPos = CInt(bmpCell.Height - s.Height)
            End Select

            br = New SolidBrush(TextColor)
            br.Color = TextColor

            bmpGFX.DrawString(Text, _Font, br, xPos, yPos)

        Finally
            If Not bmpGFX Is Nothing Then
                bmpGFX.Dispose()
            End If

            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try

        Return

    End Sub

    ''' <summary>
    ''' Re-entry guard for OnPaint: set while a paint is in progress and reset on every exit path
    ''' shown, so a nested paint returns at once.
    ''' </summary>
    Private ef As Boolean

    ''' <summary>
    ''' Paints the visible window of the grid: rows from VScrollBar.Value and columns from
    ''' HScrollBar.Value, where the first drawn line always shows row 0 and the first drawn column
    ''' always shows column 0, so the row at VScrollBar.Value and the column at HScrollBar.Value are
    ''' covered by the headers. Every failure is swallowed and leaves ef reset.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Try
            ' Nothing is drawn while the inherited Clear_Active or m_Aktualisieren state disallows
            ' it or while Neuzeichnen is False.
            If Clear_Active Then
                ef = False
                Exit Sub
            End If

            If m_Aktualisieren = False Then
                ef = False
                Exit Sub
            End If


            If m_bNeuzeichnen = False Then
                ef = False
                Exit Sub
            End If

            If ef = True Then Exit Sub

            ef = True

            ' Cells are composed in the inherited OffScreen buffer; bmp receives the finished
            ' buffer and is the only image drawn onto the screen.
            Dim bmp As Bitmap = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            Dim gfx1 As Graphics = Graphics.FromImage(Me.OffScreen)
            Dim gfx As Graphics = Graphics.FromImage(bmp)
            Dim _Font As System.Drawing.Font

            Try
                _Font = Me.Font
            Catch
                _Font = New Font("MS Sans Serif", 8, FontStyle.Regular)
            End Try


            ' Background for everything outside the cells, e.g. to the right of the last column.
            gfx1.FillRectangle(New SolidBrush(Me.HGFarbeRand), Me.ClientRectangle)

            Dim yPos As Int32 = 0
            Dim iRow As Int32

            ' A negative scroll value resets that bar to the range 0..0 before it is used as the
            ' first row or column index.
            If Me.VScrollBar.Value < 0 Then
                Me.VScrollBar.Minimum = 0
                Me.VScrollBar.Maximum = 0
                Me.VScrollBar.Value = 0
            End If
            If Me.HScrollBar.Value < 0 Then
                Me.HScrollBar.Minimum = 0
                Me.HScrollBar.Maximum = 0
                Me.HScrollBar.Value = 0
            End If


            iRow = Me.VScrollBar.Value

            Dim iCountVisibleRows As Int32 = 0

            If Items.Count = 0 Then
                ef = False
                Exit Sub
            End If

            ' Draws at most RowDrawCount lines, counted from VScrollBar.Value, and never beyond
            ' the last item.
            While iRow < Me.VScrollBar.Value + Me.RowDrawCount And iRow < Items.Count
                Dim liWidthVScroll As Int32, cur_cellheight As Int32, liPosXSelected As Int32, liPosY As Int32, liCellWidth As Int32

                If iRow = Me.SelectedIndex And iCountVisibleRows > 0 Then
                    liWidthVScroll = 0
                    If Me.VScrollBar.Visible Then liWidthVScroll = Me.VScrollBar.Width
                    liPosXSelected = 0
                    liPosY = yPos
                    liCellWidth = Me.ClientSize.Width - liWidthVScroll
                    cur_cellheight = CType(Items(iRow), TabRow).RowHeight
                Else

                End If
                gfx.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Control), Me.ClientSize.Width - Me.VScrollBar.Width, Me.ClientSize.Height - Me.HScrollBar.Height, Me.VScrollBar.Width, Me.HScrollBar.Height)
                Dim iActRow As TabRow = CType(Me.Items(iRow), TabRow)
                Dim x As Int32 = Me.HScrollBar.Value
                Dim iColCount As Int32 = 0

                Dim liPosX As Int32 = 0
                Dim liColWidth As Int32 = Me.ColumnWidths(0)

                While x < Me.HScrollBar.Value + Me.ColDrawCount And x < Me.ColCount

                    Try
                        Dim CellTemp As Cell = CType(iActRow.m_Cells(x), Cell)
                        Dim p_backColor As Color = CellTemp.m_BackColor

                        ' Each cell gets a new font built from its own size and style; when that
                        ' fails, the fallback font is used.
                        Try
                            _Font = New Font(Me.Font.Name, CellTemp.m_FontSize, CellTemp.m_FontStyle)
                        Catch
                            _Font = New Font("MS Sans Serif", 8, FontStyle.Regular)
                        End Try

                        ' iCountVisibleRows > 0 keeps the header line from being highlighted even
                        ' when SelectedIndex points at the scrolled top row.
                        If iRow = Me.SelectedIndex And iCountVisibleRows > 0 Then
                            p_backColor = System.Drawing.SystemColors.Highlight
                        End If

                        Dim bmpCell As Bitmap
                        Dim gfxLine As Graphics

                        ' The header line takes the height of row 0 whatever row it stands for,
                        ' and the first drawn column takes the width of column 0, so the cell size
                        ' matches the header it shows.
                        If iColCount = 0 And iCountVisibleRows > 0 Then
                            bmpCell = New Bitmap(Me.ColumnWidths(0), CType(Me.Items(iRow), TabRow).RowHeight)
                        ElseIf iCountVisibleRows = 0 Then
                            bmpCell = New Bitmap(Me.ColumnWidths(x), CType(Me.Items(0), TabRow).RowHeight)
                        Else
                            bmpCell = New Bitmap(Me.ColumnWidths(x), CType(Me.Items(iRow), TabRow).RowHeight)
                        End If

                        gfxLine = Graphics.FromImage(bmpCell)

                        ' Header cells: filled with HGFarbeFest, and text taken from row 0 for the
                        ' header line and from column 0 for the header column.
                        If iColCount = 0 Or iCountVisibleRows = 0 Then
                            gfxLine.FillRectangle(New SolidBrush(Me.HGFarbeFest), 0, 0, bmpCell.Width, bmpCell.Height)
                            gfxLine.DrawRectangle(New Pen(Me.VGFarbeRand), 0, 0, bmpCell.Width, bmpCell.Height)

                            If iColCount = 0 And iCountVisibleRows > 0 Then
                                Dim sName As String = CType(CType(Me.Items(iRow), TabRow).m_Cells(0), Cell).m_Text
                                If iRow = Me.SelectedIndex Then
                                    Me.DrawAlignedText(sName, _Font, CType(CType(Me.Items(iRow), TabRow).m_Cells(0), Cell).m_TextAlign, Me.CalcTextColor(p_backColor), e.Graphics, bmpCell)
                                Else
                                    Me.DrawAlignedText(sName, _Font, CType(CType(Me.Items(iRow), TabRow).m_Cells(0), Cell).m_TextAlign, Me.VGFarbeFest, e.Graphics, bmpCell)
                                End If

                            ElseIf iCountVisibleRows = 0 And iColCount > 0 Then
                                Dim iActCell As Cell = CType(CType(Me.Items(0), TabRow).m_Cells(x), Cell)
                                Dim sName As String = iActCell.m_Text
                                Dim i_FontSize As Int32 = iActCell.m_FontSize
                                Dim i_FontStyle As FontStyle = iActCell.m_FontStyle
                                Dim f As System.Drawing.Font = New Font(_Font.Name, i_FontSize, i_FontStyle)
                                Me.DrawAlignedText(sName, f, iActCell.m_TextAlign, iActCell.m_ForeColor, e.Graphics, bmpCell)
                            End If

                            ' Top-left corner: text of row 0, column 0, drawn with that cell's
                            ' font size, style and foreground color.
                            If iColCount = 0 And iCountVisibleRows = 0 Then 'obere
                                Dim iActCell As Cell = CType(CType(Me.Items(0), TabRow).m_Cells(iColCount), Cell)
                                Dim sName As String = iActCell.m_Text
                                Dim i_FontSize As Int32 = iActCell.m_FontSize
                                Dim i_FontStyle As FontStyle = iActCell.m_FontStyle
                                Dim f As System.Drawing.Font = New Font(_Font.Name, i_FontSize, i_FontStyle)
                                Me.DrawAlignedText(sName, f, iActCell.m_TextAlign, iActCell.m_ForeColor, e.Graphics, bmpCell)
                            End If
                        Else

                            ' Data cells: the selected row uses the marking colors, other rows use
                            ' the cell's own background and foreground colors.
                            If iRow = Me.SelectedIndex Then
                                gfxLine.FillRectangle(New SolidBrush(Me.HGFarbeMarkierung), 0, 0, bmpCell.Width, bmpCell.Height)
                            Else
                                gfxLine.FillRectangle(New SolidBrush(p_backColor), 0, 0, bmpCell.Width, bmpCell.Height)
                            End If
                            gfxLine.DrawRectangle(New Pen(Me.VGFarbeRand), 0, 0, bmpCell.Width, bmpCell.Height)

                            Dim txt As String = CellTemp.m_Text
                            If iRow = Me.SelectedIndex Then
                                Me.DrawAlignedText(txt, _Font, CellTemp.m_TextAlign, Me.VGFarbeMarkierung, e.Graphics, bmpCell)
                            Else
                                Me.DrawAlignedText(txt, _Font, CellTemp.m_TextAlign, CellTemp.m_ForeColor, e.Graphics, bmpCell)
                            End If
                        End If

                        ' The cell bitmap and its font are disposed right after being copied, so
                        ' each cell allocates and frees its own resources.
                        gfx1.DrawImage(bmpCell, liPosX, yPos)

                        bmpCell.Dispose()
                        _Font.Dispose()
                        gfxLine.Dispose()
                        bmpCell = Nothing
                        gfxLine = Nothing
                        _Font = Nothing
                    Catch
                    End Try
                    ' The position advances even when the cell failed, so the columns after it
                    ' keep their places; the first drawn column always advances by the width of
                    ' column 0.
                    If iColCount > 0 Then
                        liPosX += Me.ColumnWidths(x)
                    Else
                        liPosX += Me.ColumnWidths(0)
                    End If

                    x += 1
                    iColCount += 1
                End While

                ' The header line advances by the height of row 0, every other line by its own
                ' row's height, matching the heights used for the cell bitmaps.
                If iCountVisibleRows = 0 Then
                    yPos += CType(Me.Items(0), TabRow).RowHeight
                Else
                    yPos += CType(Me.Items(iRow), TabRow).RowHeight
                End If


                ' Increments iRow by one; the value returned by Math.Min is discarded.
                Math.Min(System.Threading.Interlocked.Increment(iRow), iRow - 1)
                iCountVisibleRows += 1
            End While

            ' Copies the composed buffer into bmp, then puts bmp on the screen in one draw.
            gfx.DrawImage(Me.OffScreen, 0, 0)
            e.Graphics.DrawImage(bmp, 0, 0)

            gfx.Dispose()
            gfx1.Dispose()
            bmp.Dispose()
            gfx = Nothing
            gfx1 = Nothing
            bmp = Nothing

            ef = False
            System.GC.Collect()

        Catch ex As Exception
            Dim v As String = ex.ToString
            ef = False
            Exit Sub
        End Try
        ef = False
    End Sub

    ''' <summary>
    ''' Rebuilds the whole table: clamps the row and column counts, sets default widths, replaces
    ''' every item with an empty TabRow, colors the header cells, then recomputes the scroll sizes
    ''' and invalidates. The font falls back to MS Sans Serif 8 when it cannot be created.
    ''' </summary>
    Public Sub TabInit(ByVal FeldNr As Int32, ByVal AnzahlSpalten As Int32, ByVal SpaltenBreiteFix As Int32,
      ByVal AnzahlZeilen As Int32, ByVal ZeilenHoeheFix As Int32, Optional ByVal FontName As String = "",
      Optional ByVal FontGroesse As Integer = 8, Optional ByVal _Modus As Int32 = 0, Optional ByVal TextUmbruch As Boolean = False)

        ' FeldNr      Feldnummer, wie vom Anwender festgelegt
        ' AnzSpalten    Anzahl der Spalten
        ' SpalBreFx     0: alle Spalten gleich breit, fester Wert: alle Spalten gleich breit
        '              und entsprechen dem Fix-Wert, Negative Zahl: Wert entspricht durchschnittlicher
        '               prozentualer Spaltenbreite (breitester Eintrag in jeder Spalte). Der negative
        '               Wert wird in Prozent umgerechnet
        ' AnzahlZei   Anzahl der Zeilen
        ' ZeiHoeFx     0: alle Zeilen gleich hoch, fester Wert: alle Zeilen gleich hoch
        '              und entsprechen dem Fix-Wert
        m_bInitialized = True
        m_iModus = _Modus

        Try
            Me.Font = New Font(FontName, FontGroesse, FontStyle.Regular)
        Catch ex As Exception
            Me.Font = New Font("MS Sans Serif", 8, FontStyle.Regular)
        End Try
        Dim i As Int32
        Dim J As Int32


        ' Row count is clamped to 1..10000, and anything below 1 becomes 2; e.g. 0 gives 2 rows
        ' and 20000 gives 10000.
        If AnzahlZeilen < 1 Then
            m_iNumRows = 2
        ElseIf AnzahlZeilen > 10000 Then
            m_iNumRows = 10000
        Else
            m_iNumRows = AnzahlZeilen
        End If

        ' Column count is clamped to at most 256, and anything below 1 becomes 3.
        If AnzahlSpalten > 256 Then
            Me.ColCount = 256
        ElseIf AnzahlSpalten < 1 Then
            Me.ColCount = 3
        Else
            Me.ColCount = AnzahlSpalten
        End If

        Me.ColumnWidths(0) = 30

        For i = ColumnLeft To Me.ColCount - 1  ' Spaltenbreite festlegen
            Me.ColumnWidths(i) = 50

        Next
        ' Existing rows and their contents are discarded; every new row gets a string array of
        ' ColCount elements.
        Me.Items.Clear()

        For J = 0 To m_iNumRows - 1

            Dim NewRow As New TabRow(New String(Me.ColCount - 1) {})
            Me.Items.Add(NewRow)
        Next


        ' Tests the arguments as passed, not the clamped counts, so a call with 0 rows or 0
        ' columns builds the default rows without setting their colors and font size.
        If AnzahlZeilen > 0 And AnzahlSpalten > 0 Then
            For J = 0 To m_iNumRows - 1 ' Zeile
                Dim iActRow As TabRow = CType(Me.Items(J), TabRow)
                For i = 0 To Me.ColCount - 1 'Spalte
                    Dim act As Cell = CType(iActRow.m_Cells(i), Cell)

                    If J = 0 Then
                        act.m_BackColor = Me.HGFarbeFest
                        act.m_ForeColor = Me.VGFarbeFest
                    Else

                        If i = 0 Then
                            act.m_BackColor = Me.HGFarbeFest
                            act.m_ForeColor = Me.VGFarbeFest

                        Else
                            act.m_BackColor = Me.HGFarbeVerschiebbar
                            act.m_ForeColor = Me.VGFarbeVerschiebbar
                        End If
                    End If
                    act.m_FontSize = FontGroesse
                Next
            Next J

        End If
        Me.InitScrollSizes()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Stores text, font size and alignment in one cell; note the order column, then row. An
    ''' out-of-range index throws inside the Try and leaves the cell unchanged.
    ''' </summary>
    Public Sub TabWriteCel(ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal vaText As String, Optional ByVal vaAusrichtung As Int32 = 0, Optional ByVal vaFontSize As Int32 = 0, Optional ByVal vaFontAttribut As Int32 = 0)
        ' vaSpalte  Spalte 
        ' vaZeile      Zeile
        ' vaText        Text
        ' vaAusrich  Ausrichtung

        Try
            If m_bInitialized = False Then Exit Sub

            CType(CType(Me.Items(vaZeile), TabRow).m_Cells(vaSpalte), Cell).m_Text = vaText

            ' A font size of 0 means the control's current font size.
            If vaFontSize = 0 Then vaFontSize = Me.Font.Size

            CType(CType(Me.Items(vaZeile), TabRow).m_Cells(vaSpalte), Cell).m_FontSize = vaFontSize
            CType(CType(Me.Items(vaZeile), TabRow).m_Cells(vaSpalte), Cell).m_TextAlign = vaAusrichtung

            ' With Neuzeichnen False the data is stored but neither visibility nor repaint is
            ' touched.
            If m_bNeuzeichnen = False Then Exit Sub

            ' A hidden control is made visible (subject to the layer test); a visible one is
            ' invalidated.
            If Not Me.Visible Then
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    If LayerSteuerwortWert And System.Math.Pow(2, LayerNR) Then
                        Me.InitScrollSizes()
                        Me.Visible = True
                        RaiseEvent OnVisible(Feldnummer)
                    End If
                Else
                    Me.Visible = True
                    RaiseEvent OnVisible(Feldnummer)
                End If

            Else
                Me.Invalidate()
            End If
        Catch ex As Exception
            Dim t As String = "123"
            t = ex.ToString
            t = t
        End Try

    End Sub

    ''' <summary>
    ''' Scrolls so that TopRowModus becomes the top row, then selects vaPosition; e.g.
    ''' SetCursorPos(0, 5) with a scroll maximum of 3 sets VScrollBar.Value to 3 and selects row 1.
    ''' </summary>
    Public Sub SetCursorPos(ByVal vaPosition As Int32, Optional ByVal TopRowModus As Int32 = 0)
        ' vaPosition        absolute Zeile
        ' TopRowModus   absolut: Zeile, aktuelle Position wird der obersten Liste zugewiesen
        '                       relativ: Zeilenzuweisung
        Try

            ' The position is clamped to the rows 1..Items.Count - 1, so the header row 0 is
            ' selected only in a table without rows.
            If vaPosition < 1 Then vaPosition = 1
            If vaPosition > Me.Items.Count - 1 Then vaPosition = Me.Items.Count - 1

            ' Negative top rows count as row 0.
            If TopRowModus < 0 Then TopRowModus = 0
            If TopRowModus = 0 Then
            End If

            ' SelectedIndex is set to the top row first and replaced by vaPosition below, so the
            ' final selection is vaPosition.
            Me.SelectedIndex = TopRowModus

            If TopRowModus > Me.VScrollBar.Maximum Then
                Me.VScrollBar.Value = Me.VScrollBar.Maximum
            Else
                Me.VScrollBar.Value = TopRowModus
            End If

            Me.SelectedIndex = vaPosition
            Me.Invalidate()
            Me.Update()
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Sets the pixel width of one column; columns outside ColumnWidths and negative widths are
    ''' ignored.
    ''' </summary>
    Public Sub TabCol(ByVal vaspalte As Int32, ByVal vaBreite As Int32)
        ' vaspalte         Spalte
        ' vaBreite          Breite

        Try
            If vaspalte < 0 Or vaspalte >= Me.ColumnWidths.Length Or vaBreite < 0 Then Exit Sub
            ' Widths wider than the client area are cut to it; e.g. with a 400-pixel client,
            ' TabCol(2, 600) stores 400.
            If vaBreite > Me.ClientSize.Width Then vaBreite = Me.ClientSize.Width

            Me.ColumnWidths(vaspalte) = vaBreite
            If Not m_bNeuzeichnen Then Exit Sub

            Me.InitScrollSizes()
            Me.Invalidate()
            Me.Update()
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Sets the pixel height of one row, accepting only 1..ClientSize.Height; the method triggers
    ''' no repaint itself.
    ''' </summary>
    Public Sub TabRow(ByVal vaZeile As Int32, ByVal vaHöhe As Int32)
        ' vaZeile         Zeilennummer
        ' vaHöhe          Höhe

        Try

            If vaZeile < 0 Or vaZeile >= Me.Items.Count Or vaHöhe < 1 Or vaHöhe > Me.ClientSize.Height Then Exit Sub
            CType(Me.Items(vaZeile), TabRow).RowHeight = vaHöhe

            If Not m_bNeuzeichnen Then Exit Sub
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Builds a row from a tab-separated string and inserts it at RowIndex, coloring column 0 with
    ''' the fixed colors and the rest with the movable colors, all in the control's font size.
    ''' </summary>
    Public Sub TabInsRow(ByVal RowIndex As Int32, ByVal Text As String)
        ' vaZeile             Zeilennummer, an der die Zeile eingefügt wird
        ' vaInhalt             Liste, die die anzufügende Zeile erzeugt,
        '                       - vorderstes Element entspricht Spalte 1, 
        '                       - letztes Element letzter Spalte

        Try
            ' The fields are fitted to ColCount: with 4 columns, "a" Tab "b" becomes {"a", "b",
            ' Nothing, Nothing}, and extra fields are dropped.
            Dim S As String() = Text.Split(New Char() {Chr(9)})
            If Me.ColCount <> S.Length Then
                ReDim Preserve S(Me.ColCount - 1)
            End If

            If RowIndex < 0 Then Exit Sub

            Dim NewRow As New TabRow(S)
            For i As Int32 = 0 To Me.ColCount - 1
                Dim act As Cell = CType(NewRow.m_Cells(i), Cell)
                If i = 0 Then
                    act.m_BackColor = Me.HGFarbeFest
                    act.m_ForeColor = Me.VGFarbeFest
                Else
                    act.m_BackColor = Me.HGFarbeVerschiebbar
                    act.m_ForeColor = Me.VGFarbeVerschiebbar
                End If

                act.m_FontSize = Convert.ToInt32(Me.Font.Size)
            Next

            ' RowIndex 0 appends at the end instead of inserting before the header row; an index
            ' beyond Items.Count throws and the row is not added.
            If RowIndex = 0 Then
                Me.Items.Add(NewRow)
            Else
                Me.Items.Insert(RowIndex, NewRow)
            End If

            ' Scroll sizes follow the new row count only while Neuzeichnen is True.
            If Me.m_bNeuzeichnen Then Me.InitScrollSizes()
            If Not Me.Visible Then
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    If LayerSteuerwortWert And System.Math.Pow(2, LayerNR) Then
                        Me.Visible = True
                        RaiseEvent OnVisible(Feldnummer)
                    End If
                Else
                    Me.Visible = True
                    RaiseEvent OnVisible(Feldnummer)
                End If
            End If

            If Not m_bNeuzeichnen Then Exit Sub
            Me.Invalidate()
            Me.Update()
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the texts of an existing row from a tab-separated string, starting at column 0;
    ''' colors, fonts and row height stay as they are.
    ''' </summary>
    Public Sub TabWriteRow(ByVal RowIndex As Int32, ByVal Text As String)
        ' vaZeile          Zeile
        ' vaInhalt          Liste, die die anzufügende Zeile erzeugt,
        '                   - vorderstes Element entspricht Spalte 1, 
        '                   - letztes Element letzter Spalte
        Try

            Dim S As String() = Text.Split(New Char() {Chr(9)})
            ' Only longer input is cut to ColCount, so shorter input leaves the remaining cells
            ' unchanged: "x" Tab "y" on a 4-column row writes columns 0 and 1 only.
            If Me.ColCount < S.Length Then
                ReDim Preserve S(Me.ColCount - 1)
            End If

            If RowIndex < 0 Or RowIndex >= Me.Items.Count Then Exit Sub

            Dim NewRow As New TabRow(S)
            For i As Int32 = 0 To S.Length - 1
                CType(CType(Me.Items(RowIndex), TabRow).m_Cells(i), Cell).m_Text = S(i)
            Next

            If Not m_bNeuzeichnen Then Exit Sub

            Me.InitScrollSizes()
            If Not Me.Visible Then
                If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                    If LayerSteuerwortWert And System.Math.Pow(2, LayerNR) Then
                        Me.Visible = True
                        RaiseEvent OnVisible(Feldnummer)
                    End If
                Else
                    Me.Visible = True
                    RaiseEvent OnVisible(Feldnummer)
                End If
            End If
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected row index, or -1 if reading it throws.
    ''' </summary>
    Public Function GetCursPos() As Int32
        Try
            Return Me.SelectedIndex
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Removes a row, refusing the header row 0 and any table with fewer than 3 rows, so at least
    ''' two rows always remain; an index beyond the last row throws and is swallowed.
    ''' </summary>
    Public Sub TabDelRow(ByVal RowIndex As Int32)
        ' vaZeile             zu löschende Zeile

        Try
            If RowIndex < 1 Or Me.Items.Count < 3 Then Exit Sub
            Me.Items.RemoveAt(RowIndex)
            Me.Items.TrimToSize()
            Me.InitScrollSizes()

            If Not m_bNeuzeichnen Then Exit Sub
            Me.Invalidate()
            Me.Update()
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Marks one cell as editable; OnItemDoubleClicked opens the text editor only for cells with
    ''' this flag. A row index out of range throws and is swallowed.
    ''' </summary>
    Public Sub TabCelEditable(ByVal vaSpalte As Int32, ByVal vaZeile As Int32, ByVal Editablemode As Boolean)
        ' vaSpalte  Spaltennummer
        ' vaZeile      Zeilennummer
        Try
            If vaSpalte < 0 Or vaSpalte >= CType(Me.Items(vaZeile), TabRow).m_Cells.Count Then Exit Sub
            CType(CType(Me.Items(vaZeile), TabRow).m_Cells(vaSpalte), Cell).m_Editable = Editablemode


        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try

    End Sub
    ''' <summary>
    ''' Returns a cell's text, or String.Empty when the column or row is out of range.
    ''' </summary>
    Public Function TabReadCel(ByVal vaSpalte As Int32, ByVal vaZeile As Int32) As String
        ' vaSpalte  Spaltennummer
        ' vaZeile      Zeilennummer

        Try
            If vaSpalte < 0 Or vaSpalte >= CType(Me.Items(vaZeile), TabRow).m_Cells.Count Then
                Return String.Empty
            End If

            Return CType(CType(Me.Items(vaZeile), TabRow).m_Cells(vaSpalte), Cell).m_Text
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Sets a cell's foreground and background from two Int32 color values; note the order row,
    ''' then column, unlike TabWriteCel.
    ''' </summary>
    Public Sub TabCelColor(ByVal ZeilenNr As Int32, ByVal SpaltenNr As Int32, ByVal VgFarbe As Int32, ByVal HgFarbe As Int32)
        ' vaSpalte  Spalte
        ' vaZeile      Zeile
        ' vaFarbe     Farbe

        Try
            Dim newFColor As Color
            Dim newAColor As Color

            ' Bytes are taken low byte first, so byte 0 is red, byte 1 green, byte 2 blue: the
            ' value 255 gives pure red.
            Dim BVgFArbe As Byte() = BitConverter.GetBytes(VgFarbe)
            Dim BHgFArbe As Byte() = BitConverter.GetBytes(HgFarbe)

            ' A high byte of exactly 128 marks a system color: the low byte is passed to
            ' GetSysColor and its result is split into red, green and blue the same way.
            If BVgFArbe(3) = 128 Then  'Bit 7 gesetzt
                BVgFArbe = BitConverter.GetBytes(GetSysColor(BVgFArbe(0)))
                newFColor = Color.FromArgb(BVgFArbe(0), BVgFArbe(1), BVgFArbe(2))
            Else
                newFColor = Color.FromArgb(BVgFArbe(0), BVgFArbe(1), BVgFArbe(2))
            End If

            If BHgFArbe(3) = 128 Then  'Bit 7 gesetzt
                BHgFArbe = BitConverter.GetBytes(GetSysColor(BHgFArbe(0)))
                newAColor = Color.FromArgb(BHgFArbe(0), BHgFArbe(1), BHgFArbe(2))
            Else
                newAColor = Color.FromArgb(BHgFArbe(0), BHgFArbe(1), BHgFArbe(2))
            End If

            CType(CType(Me.Items(ZeilenNr), TabRow).m_Cells(SpaltenNr), Cell).m_ForeColor = newFColor
            CType(CType(Me.Items(ZeilenNr), TabRow).m_Cells(SpaltenNr), Cell).m_BackColor = newAColor

            If Not m_bNeuzeichnen Then Exit Sub
            Me.Invalidate()
            Me.Update()
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Returns the column count and the row count of this table; the row count includes the header
    ''' row.
    ''' </summary>
    Public Sub TabReadInfo(ByVal vaFeldNr As Int32, ByRef vaAnzSpalten As Int32, ByRef vaAnzZeilen As Int32)
        ' Feldnummer  Feldnummer, für die die Info gegeben werden soll, wenn 0,
        '               so wird die Feldnummer zurückgegeben, die zuletzt 
        '               als Feldnummer verwendet wurde
        'AnzSp           Anzahl der Spalten
        'AnzZe Anzahl der Zeilen dieser Tabelle
        Try
            vaFeldNr = Me.Feldnummer

            vaAnzSpalten = Me.ColCount
            vaAnzZeilen = Me.Items.Count
        Catch ex As Exception
            Dim v As String = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Shows a DataTable: rebuilds the grid with one extra header row and header column, writes the
    ''' column names into row 0 and 1-based row numbers into column 0, applies the given sizes,
    ''' alignment, font size and style to every cell, and fills the data. Null tables or tables
    ''' without columns are ignored, and all exceptions are swallowed.
    ''' </summary>
    Public Sub TabShowDataTable(ByVal dt As DataTable, ByVal rowHeight As Int32, ByVal rowHeaderWidth As Int32, ByVal columnWidth As Int32, ByVal fontName As String, ByVal fontSize As Int32, ByVal alignment As Int32, ByVal fontStyle As Int32)
        Dim _fontName As String = Nothing
        Dim _fontSize As Int32 = 8

        Try
            If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then

                ' A missing, blank or whitespace-only font name, or a size below 1, selects MS
                ' Sans Serif 8.
                If fontName IsNot Nothing AndAlso fontName <> String.Empty AndAlso fontSize >= 1 Then
                    _fontName = fontName.Trim
                    _fontSize = fontSize

                    If _fontName = String.Empty Then
                        _fontName = "MS Sans Serif"
                        _fontSize = 8
                    End If
                Else
                    _fontName = "MS Sans Serif"
                    _fontSize = 8
                End If
                ' A table with 3 columns and 5 rows becomes a grid of 4 columns and 6 rows; the
                ' current Modus is kept.
                TabInit(Me.Feldnummer, dt.Columns.Count + 1, 0, dt.Rows.Count + 1, 0, _fontName, _fontSize, Me.Modus)

                Dim c As Int32 = Me.ColCount
                ' Counts are read back after TabInit, so the clamped values drive the loops: more
                ' than 9999 data rows show only the first 9999.
                Dim r As Int32 = Me.m_iNumRows

                For i As Int32 = 0 To c - 2 ' Spaltenname mit Text füllen
                    CType(CType(Me.Items(0), TabRow).m_Cells(i + 1), Cell).m_Text = dt.Columns(i).ColumnName
                Next

                ' These widths and heights replace the defaults TabInit just set.
                If Me.ColumnWidths IsNot Nothing AndAlso Me.ColumnWidths.Length > 0 Then
                    Me.ColumnWidths(0) = rowHeaderWidth
                    If Me.ColumnWidths.Length > 1 Then
                        For i As Int32 = 1 To Me.ColumnWidths.Length - 1
                            Me.ColumnWidths(i) = columnWidth
                        Next
                    End If
                End If

                If Me.Items IsNot Nothing AndAlso Me.Items.Count > 0 Then
                    For i As Int32 = 0 To Me.Items.Count - 1
                        CType(Me.Items(i), TabRow).RowHeight = rowHeight
                    Next
                End If


                For i As Int32 = 0 To r - 1
                    For j As Int32 = 0 To Me.ColCount - 1

                        Dim ic As Cell = CType(CType(Me.Items(i), TabRow).m_Cells(j), Cell)
                        ic.m_TextAlign = alignment
                        ic.m_FontSize = _fontSize
                        ic.m_FontStyle = fontStyle
                        ic = Nothing
                    Next
                Next

                ' Row i + 1 shows DataTable row i; a row marked Deleted gets its number but keeps
                ' empty data cells.
                For i As Int32 = 0 To r - 2 ' Zeilenname mit Text füllen
                    CType(CType(Me.Items(i + 1), TabRow).m_Cells(0), Cell).m_Text = (i + 1).ToString

                    If Not dt.Rows(i).RowState = DataRowState.Deleted Then

                        For ii As Int32 = 0 To dt.Columns.Count - 1
                            CType(CType(Me.Items(i + 1), TabRow).m_Cells(ii + 1), Cell).m_Text = dt.Rows(i).Item(ii).ToString
                        Next
                    End If
                Next

                Me.InitScrollSizes()
                If Not Me.Visible Then
                    If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                        If LayerSteuerwortWert And System.Math.Pow(2, LayerNR) Then
                            Me.Visible = True
                            RaiseEvent OnVisible(Feldnummer)
                        End If
                    Else
                        Me.Visible = True
                        RaiseEvent OnVisible(Feldnummer)
                    End If
                End If

                Me.Invalidate()
                Me.Update()
            End If

        Catch ex As Exception
        Finally
            _fontName = Nothing
        End Try
    End Sub

    Public Function TabExport() As String(,)

        Try

        Catch ex As Exception
            Dim v As String = ex.ToString
            v = v
        End Try
        Return Nothing
    End Function


    Public Sub TabShowTable_IMPORT(ByVal TT As String(,), ByVal rowHeight As Int32, ByVal rowHeaderWidth As Int32, ByVal columnWidth As Int32, ByVal fontName As String, ByVal fontSize As Int32, ByVal alignment As Int32, ByVal fontStyle As Int32, Optional ByVal UseHeaders As Boolean = False)

    End Sub

    ''' <summary>
    ''' Left empty so no background is erased before OnPaint draws its buffered image over the
    ''' client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub ' OnPaintBackground

    ''' <summary>
    ''' Hit-tests a press: presses on the header line are ignored, a press on a data row selects it,
    ''' and the column is found from the column widths; a press on the already selected row within
    ''' 250 ms of the last recorded press is treated as a double click.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Try
            Dim iPosY As Int32 = Me.VScrollBar.Value
            Dim iPStart As Int32 = 0
            Dim curIndex As Int32 = -1
            Dim needsRefresh As Boolean = False

            If Me.Items.Count < 1 Then Exit Sub
            If Me.Modus = 1 Then RaiseEvent AuswahllisteMouseDown(Feldnummer)
            Dim c As Int32 = CType(Me.Items(0), TabRow).RowHeight
            iPStart = c
            ' Rows are walked from VScrollBar.Value + 1, as OnPaint draws them; e.g. header height
            ' 20, rows of 20 and e.Y = 45 stop at iPosY 2 (40 to 60), which becomes the selection.
            If e.Y > iPStart Then

                Do
                    iPosY += 1
                    If Me.Items.Count <= 1 Then Exit Sub
                    iPStart += CType(Me.Items(iPosY), TabRow).RowHeight
                Loop While iPStart < e.Y And (iPosY + 1) < Me.Items.Count

                Dim rowPos As Int32 = iPosY - Me.VScrollBar.Value
                If rowPos > 0 Then
                    If (Me.VScrollBar.Value + rowPos) < Me.Items.Count Then
                        curIndex = Me.VScrollBar.Value + rowPos
                        If Not Me.SelectedIndex = curIndex Then
                            needsRefresh = True
                            Me.SelectedIndex = curIndex
                            m_iLastClick = System.Environment.TickCount
                        End If
                    End If
                End If
                Dim cntPos As Int32 = 0
                Dim curCol As Int32
                ' Columns are summed from column 0 without the horizontal scroll offset; with
                ' widths 30, 50, 50 a press at x = 70 gives SelectedCol 1, and x = 0 gives -1.
                While e.X > cntPos
                    cntPos += Me.ColumnWidths(curCol)
                    curCol += 1
                End While

                Me.SelectedCol = CShort(curCol - 1)

                ' A changed selection repaints and records the time, so clicking a row and then
                ' clicking it again within 250 ms counts as a double click.
                If needsRefresh Then
                    Me.Invalidate()
                    Me.Update()
                    ' In single-click mode the new index is written here, if PVADResse has a
                    ' nonzero BitAnzahl.
                    If m_singleClickPV Then
                        If PVADResse.BitAnzahl > 0 Then
                            SchreibePVA(PVADResse, Me.SelectedIndex)
                        End If
                    End If
                Else
                    'Double Click event
                    If (System.Environment.TickCount - m_iLastClick) < 250 And Me.SelectedIndex <> -1 Then

                        OnItemDoubleClicked()

                    Else
                        m_iLastClick = System.Environment.TickCount
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles a double click: writes the index when not in single-click mode, closes a selection
    ''' list (Modus 1), and opens the editor for an editable cell.
    ''' </summary>
    Private Sub OnItemDoubleClicked()
        If Not m_singleClickPV Then
            If PVADResse.BitAnzahl > 0 Then
                SchreibePVA(PVADResse, Me.SelectedIndex)
            End If
        End If

        ' In selection-list mode the control hides itself and the parent repaints the area it
        ' covered.
        If m_iModus = 1 Then
            Me.Visible = False
            Me.Parent.Invalidate()
            Me.Parent.Update()
        End If


        Dim frmA As frmAlpha
        Dim s As String

        ' The cell at the selected row and column is edited in a modal frmAlpha; its Zeichenfolge
        ' replaces the cell text once ShowDialog returns.
        If Me.SelectedCol > -1 And Me.SelectedIndex > -1 Then
            If CType(CType(Me.Items(Me.SelectedIndex), TabRow).m_Cells(Me.SelectedCol), Cell).m_Editable = True Then
                s = ""
                s = CType(CType(Me.Items(Me.SelectedIndex), TabRow).m_Cells(Me.SelectedCol), Cell).m_Text
                frmA = New frmAlpha()
                frmA.Zeichenfolge = s
                frmA.ShowDialog()
                CType(CType(Me.Items(Me.SelectedIndex), TabRow).m_Cells(Me.SelectedCol), Cell).m_Text = frmA.Zeichenfolge

                frmA = Nothing
            End If
        End If
        Me.Invalidate()
        Me.Update()

    End Sub

    ''' <summary>
    ''' Moves the selection up one row, stopping at row 0 (the header row is selectable here); no
    ''' selection becomes row 0.
    ''' </summary>
    Public Sub SelectPrevious()
        If Me.Items.Count = 0 Then
            Return
        End If
        If Me.SelectedIndex < 0 Then
            Me.SelectedIndex = 0
            Return
        End If
        If (Me.SelectedIndex - 1) >= 0 Then
            Me.SelectedIndex -= 1S
            Return
        End If
    End Sub
    ''' <summary>
    ''' Moves the selection down one row, stopping at the last row; no selection becomes row 0.
    ''' </summary>
    Public Sub SelectNext()
        If Me.Items.Count = 0 Then
            Return
        End If
        If Me.SelectedIndex < 0 Then
            Me.SelectedIndex = 0
            Return
        End If
        If (Me.SelectedIndex + 1) < Me.Items.Count Then
            Me.SelectedIndex += 1S
            Return
        End If
    End Sub

    ''' <summary>
    ''' Detaches the SelectedIndexChanged handler and empties Items before the base class disposes
    ''' the control.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler SelectedIndexChanged, AddressOf OnSelectedIndexChanged
        Me.Items.Clear()
        MyBase.Dispose(disposing)
    End Sub

End Class
