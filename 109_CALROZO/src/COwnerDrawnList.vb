' An abstract base for an owner-drawn list or grid control. It keeps the items in an ArrayList,
' tracks a focused row and column, and hosts its own vertical and horizontal scroll bars. On
' resize, CalcDimensions measures the drawing area, and RowDrawCount and ColDrawCount are derived
' from that area. A key press moves the focus, and setting SelectedIndex raises
' SelectedIndexChanged. EnsureVisible then moves the vertical bar, whose Value is the first
' visible row, and the control redraws.
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.ComponentModel


Partial Public MustInherit Class COwnerDrawnList
    Inherits CSteuerelement


    ''' <summary>
    ''' Number of columns; it is the upper bound for Left/Right navigation in OnKeyDown.
    ''' </summary>
    Dim m_colCount As Integer
    Dim m_colwidths() As Integer
    ''' <summary>
    ''' Drawing area left after reserving a scroll-bar-thick strip; set by CalcDimensions and
    ''' InitScrollSizes, and used as the dividend in ColDrawCount and RowDrawCount.
    ''' </summary>
    Dim m_intMaxWidth As Integer
    Dim m_intMaxHeight As Integer
    ''' <summary>
    ''' Focused row, exposed as SelectedIndex.
    ''' </summary>
    Dim m_intFocusIndex As Integer
    Dim m_intFocusCol As Integer
    Dim m_bmpOffScreen As Bitmap
    Dim m_vScrollBar As VScrollBar
    Dim m_hScrollBar As HScrollBar
    Dim m_aryItems As ArrayList
    ''' <summary>
    ''' Three scroll-bar widths (51 for a 17-pixel bar), used as the divisor in ColDrawCount.
    ''' </summary>
    Dim m_intMinRowWidth As Integer
    Dim m_blnHaveVScroll As Boolean

    ''' <summary>
    ''' Both bars start hidden and are anchored so they stay on the right and bottom edges when the
    ''' control resizes. TabStop is off so keyboard focus stays on the list. A SmallChange and
    ''' LargeChange of 1 make each vertical scroll step move exactly one row.
    ''' </summary>
    Sub New()

        MyBase.New()

        Me.m_vScrollBar = New VScrollBar()
        Me.m_vScrollBar.Visible = False

        Me.m_hScrollBar = New HScrollBar()
        Me.m_hScrollBar.Visible = False

        Me.m_vScrollBar.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right

        Me.m_hScrollBar.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom

        Me.Controls.Add(Me.m_vScrollBar)

        Me.Controls.Add(Me.m_hScrollBar)

        Me.m_vScrollBar.Enabled = True

        Me.m_hScrollBar.Enabled = True

        Me.m_vScrollBar.TabStop = False

        Me.m_hScrollBar.TabStop = False

        Me.m_vScrollBar.SmallChange = 1

        Me.m_vScrollBar.LargeChange = 1

        Me.m_aryItems = New ArrayList()

    End Sub
    Protected Property ColCount() As Integer
        Get
            Return Me.m_colCount
        End Get
        Set(ByVal Value As Integer)
            Me.m_colCount = Value
        End Set
    End Property
    Public Property ColumnWidths() As Integer()
        Get
            Return Me.m_colwidths
        End Get
        Set(ByVal Value As Integer())
            Me.m_colwidths = Value
        End Set
    End Property
    ''' <summary>
    ''' The bar width comes from the system metric, so a 17-pixel bar gives a minimum row width of
    ''' 51 and a maximum width of Width minus 17.
    ''' </summary>
    Public Sub InitScrollSizes()

        Me.m_vScrollBar.Width = CInt(System.Windows.Forms.SystemInformation.VerticalScrollBarWidth)

        Me.m_intMinRowWidth = Me.m_vScrollBar.Width * 3

        Me.m_intMaxWidth = Me.Width - Me.m_vScrollBar.Width

    End Sub
    ''' <summary>
    ''' True only when both bars show, which is when the bottom-right corner square between them is
    ''' occupied.
    ''' </summary>
    Public ReadOnly Property CornerRect() As Boolean
        Get
            Return ((Me.m_vScrollBar.Visible = True) AndAlso (Me.m_hScrollBar.Visible = True))
        End Get
    End Property
    Public ReadOnly Property Items() As ArrayList
        Get
            Return Me.m_aryItems
        End Get
    End Property
    Protected ReadOnly Property OffScreen() As Bitmap
        Get
            Return Me.m_bmpOffScreen
        End Get
    End Property
    Protected ReadOnly Property VScrollBar() As VScrollBar
        Get
            Return Me.m_vScrollBar
        End Get
    End Property
    Protected ReadOnly Property HScrollBar() As HScrollBar
        Get
            Return Me.m_hScrollBar
        End Get
    End Property

    Public Event SelectedIndexChanged As EventHandler


    Protected Overridable Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        RaiseEvent SelectedIndexChanged(sender, e)

    End Sub


    ''' <summary>
    ''' The Integer field is exposed as Short, so CShort throws OverflowException above 32767. The
    ''' setter raises SelectedIndexChanged only when the value actually changes.
    ''' </summary>
    Public Property SelectedIndex() As Short
        Get
            Return CShort(Me.m_intFocusIndex)
        End Get
        Set(ByVal Value As Short)

            If Me.m_intFocusIndex = Value Then

                Return

            End If

            Me.m_intFocusIndex = Value

            Me.OnSelectedIndexChanged(Me, New System.EventArgs())

        End Set
    End Property
    ''' <summary>
    ''' No event and no range check; OnKeyDown keeps it within 0 to ColCount - 1.
    ''' </summary>
    Public Property SelectedCol() As Short
        Get
            Return CShort(Me.m_intFocusCol)
        End Get
        Set(ByVal Value As Short)

            Me.m_intFocusCol = Value

        End Set
    End Property
    ''' <summary>
    ''' Redraws whenever a scroll bar's value changes; Dispose detaches it.
    ''' </summary>
    Protected Sub ScrollValueChanged(ByVal o As Object, ByVal e As EventArgs)

        Me.Redraw()

    End Sub
    ''' <summary>
    ''' Example: with Value 10 and RowDrawCount 5, rows 10 to 14 are visible. Index 20 sets Value to
    ''' 16 so row 20 is the last row; index 3 sets Value to 3, clamped to at least Minimum.
    ''' </summary>
    Public Sub EnsureVisible(ByVal index As Integer)

        If index >= Me.m_vScrollBar.Value AndAlso index <= (Me.m_vScrollBar.Value + Me.RowDrawCount - 1) Then

            Return

        End If

        If index < Me.m_vScrollBar.Value Then

            Me.m_vScrollBar.Value = Math.Max(index, Me.m_vScrollBar.Minimum)

            Return

        End If

        Me.m_vScrollBar.Value = index - Me.RowDrawCount + 1

    End Sub
    ''' <summary>
    ''' Shift alone and unlisted keys return without marking the event handled. PageUp/PageDown move
    ''' by RowDrawCount rows and clamp to the first or last row. On an empty list, End and PageDown
    ''' yield -1.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        MyBase.OnKeyDown(e)

        If e.Handled Then

            Return

        End If

        Dim index As Integer

        Dim col As Integer

        index = Me.SelectedIndex

        col = Me.SelectedCol

        Select Case e.KeyCode

            Case Keys.Shift

                Return

            Case Keys.Up

                If index > 0 Then

                    index -= 1

                End If

            Case Keys.Down

                If index < (Me.m_aryItems.Count - 1) Then

                    index += 1

                End If

            Case Keys.Prior

                If Me.RowDrawCount > 0 AndAlso index >= Me.RowDrawCount Then

                    index -= Me.RowDrawCount

                Else

                    index = 0

                End If

            Case Keys.Next

                If Me.RowDrawCount > 0 AndAlso (index + Me.RowDrawCount) <= (Me.m_aryItems.Count - 1) Then

                    index += Me.RowDrawCount

                Else

                    index = Me.m_aryItems.Count - 1

                End If

            Case Keys.Home

                index = 0

            Case Keys.End

                index = Me.m_aryItems.Count - 1

            Case Keys.Right

                If col < (Me.m_colCount - 1) Then

                    col += 1

                End If

            Case Keys.Left

                If col > 0 Then

                    col -= 1

                End If

            Case Else

                Return

        End Select

        ' The row is stored first, raising SelectedIndexChanged if it changed; then the column is
        ' stored, the view scrolls to the row, and the control redraws.
        Me.SelectedIndex = CShort(index)

        Me.SelectedCol = CShort(col)

        Me.EnsureVisible(index)

        Me.Redraw()

        e.Handled = True

    End Sub
    ''' <summary>
    ''' The extra one counts the partly visible bottom row; for example, a height of 100 with
    ''' 18-pixel items gives 100\18 + 1 = 6. The zero check prevents division by zero before the
    ''' sizes are known.
    ''' </summary>
    Protected ReadOnly Property RowDrawCount() As Integer
        Get
            If Me.m_intMaxHeight = 0 OrElse Me.m_intItemHeight = 0 Then

                Return 0

            End If

            Return (1 + (Me.m_intMaxHeight \ Me.m_intItemHeight))

        End Get
    End Property
    ''' <summary>
    ''' Example: a width of 483 and a minimum row width of 51 give 9 + 1 = 10.
    ''' </summary>
    Protected ReadOnly Property ColDrawCount() As Integer
        Get
            If Me.m_intMaxWidth = 0 OrElse Me.m_intMinRowWidth = 0 Then

                Return 0

            End If

            Return (1 + (Me.m_intMaxWidth \ Me.m_intMinRowWidth))

        End Get
    End Property
    Protected Function HScroll() As Boolean

        Return Me.m_hScrollBar.Visible

    End Function
    Protected Function VScroll() As Boolean

        Return Me.m_vScrollBar.Visible

    End Function
    ''' <summary>
    ''' The vertical bar's width serves as the thickness of both bars. For a 300x200 client and a
    ''' 17-pixel bar, the vertical bar sits at x 283 with height 183, the horizontal bar at y 183
    ''' with width 283, and the drawing area is 283x183.
    ''' </summary>
    Protected Sub CalcDimensions()

        Dim client As System.Drawing.Size = Me.ClientSize

        If Not Me.m_vScrollBar Is Nothing Then

            Me.m_vScrollBar.Location = New Point((client.Width - Me.m_vScrollBar.Width), 0)

            Me.m_vScrollBar.Height = (client.Height - Me.m_vScrollBar.Width)

            Me.m_intMaxWidth = (client.Width - Me.m_vScrollBar.Width)

        End If

        If Not Me.m_hScrollBar Is Nothing Then

            Me.m_hScrollBar.Location = New Point(0, (client.Height - Me.m_vScrollBar.Width))

            Me.m_hScrollBar.Width = (client.Width - Me.m_vScrollBar.Width)

            Me.m_hScrollBar.Height = Me.m_vScrollBar.Width

            Me.m_intMaxWidth = (client.Width - Me.m_vScrollBar.Width)

        End If

        Me.m_intMaxHeight = (client.Height - Me.m_vScrollBar.Width)

    End Sub
    ''' <summary>
    ''' Dimensions are recalculated before the base call, so Resize handlers see the new sizes.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)

        Me.CalcDimensions()

        MyBase.OnResize(e)

    End Sub
    ''' <summary>
    ''' When the sum of the channels exceeds 381, the background is treated as light and the text
    ''' uses each channel scaled to 40%, so (200,200,200) gives (80,80,80). Otherwise the text is
    ''' opaque white, as for (0,0,128).
    ''' </summary>
    Protected Function CalcTextColor(ByVal backgroundColor As Color) As Color

        Dim num As Integer = (CInt(backgroundColor.R) + CInt(backgroundColor.G)) + CInt(backgroundColor.B)

        If (num > &H17D) OrElse ((((backgroundColor.G > &H15F) AndAlso (num > &HFA)) AndAlso (backgroundColor.R > 60)) AndAlso (backgroundColor.B > 60)) Then

            Return Color.FromArgb(&HFF, (backgroundColor.R * 40) \ 100, (backgroundColor.G * 40) \ 100, (backgroundColor.B * 40) \ 100)

        End If

        Return Color.FromArgb(&HFF, &HFF, &HFF)

    End Function
    ''' <summary>
    ''' The base method is not called, so the default background fill does not happen.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        With CType(e, PaintEventArgs)

        End With

    End Sub
    ''' <summary>
    ''' Each bar's handler is removed before the bar is disposed, and the field is then set to
    ''' Nothing so a repeated call skips it. The base Dispose runs last.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then

            If Not Me.m_vScrollBar Is Nothing Then

                RemoveHandler Me.m_vScrollBar.ValueChanged, AddressOf Me.ScrollValueChanged

                Me.m_vScrollBar.Dispose()

                Me.m_vScrollBar = Nothing

            End If

            If Not Me.m_hScrollBar Is Nothing Then

                RemoveHandler Me.m_hScrollBar.ValueChanged, AddressOf Me.ScrollValueChanged

                Me.m_hScrollBar.Dispose()

                Me.m_hScrollBar = Nothing

            End If

        End If

        MyBase.Dispose(disposing)

    End Sub


End Class
