'COwnerDrawnList-Klasse Designmode integration
Imports System.Windows.Forms
Imports System.Drawing
Imports System
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

'Zelle
Friend Class Cell
    'Member
    Public m_Text As String
    Public m_TextAlign As Integer
    Public m_BackColor As Color
    Public m_ForeColor As Color
    Public m_FontSize As Integer
    Public m_FontStyle As FontStyle
    Public m_Editable As Boolean
    'Konstruktoren
    Public Sub New(ByVal Text As String, ByVal BackColor As Color, ByVal ForeColor As Color, Optional ByVal FontSize As Integer = 8, Optional ByVal Style As FontStyle = FontStyle.Regular, Optional ByVal TextAlign As Integer = 0)
        ' Each cell starts non-editable; when the optional arguments are omitted, font size is 8,
        ' style is regular and text alignment is 0.
        m_Text = Text
        m_TextAlign = TextAlign
        m_FontSize = FontSize
        m_FontStyle = Style
        m_BackColor = BackColor
        m_ForeColor = ForeColor
        m_Editable = False
    End Sub

End Class

'Zeile
Friend Class TabRow
    ''' <summary>
    ''' The row's Cell objects, kept in the order they were given.
    ''' </summary>
    Public m_Cells As ArrayList
    Private m_iHeight As Integer

    Public Property RowHeight() As Integer
        Get
            Return m_iHeight
        End Get
        Set(ByVal Value As Integer)
            ' Heights below 1 are clamped, e.g. 0 or -5 become 1, so every row adds at least 1 to
            ' the height sums in RowDrawCount and VScroll.
            If Value < 1 Then
                m_iHeight = 1
            Else
                m_iHeight = Value
            End If
        End Set
    End Property

    Public Sub New(ByVal Values() As String)
        Dim item As String
        m_Cells = New ArrayList
        ' New rows start 20 high. Each string becomes a cell with white background, black text and
        ' the Cell defaults.
        m_iHeight = 20
        For Each item In Values
            m_Cells.Add(New Cell(item, Color.White, Color.Black))
        Next

    End Sub

    Public Sub New(ByVal Cells() As Cell)
        m_Cells = New ArrayList
        m_iHeight = 20
        m_Cells.AddRange(Cells)
    End Sub

End Class

''' <summary>
''' Base for owner-drawn tables. It holds rows as TabRow objects in Items, per-column widths, row
''' and column selection, two scroll bars and an off-screen bitmap sized by CalcDimensions. This
''' class paints nothing itself; it provides OffScreen, RowDrawCount and ColDrawCount for a
''' subclass's drawing.
''' </summary>
Public MustInherit Class COwnerDrawnList
    Inherits CSteuerelement


#Region "Member"
    'private
    Private scrollWidth As Integer
    Private scrollHeight As Integer
    ''' <summary>
    ''' The three default widths match the default m_iColCount of 3.
    ''' </summary>
    Private m_iColWidths() As Integer = {30, 50, 50}
    Private m_itemHeight As Integer = -1
    ''' <summary>
    ''' -1 means no row is selected.
    ''' </summary>
    Private m_selectedIndex As Integer = -1         'aktuelle Zeile
    Private m_selectedCol As Integer = -1           'aktuelle Spalte
    Private m_offScreen As Bitmap
    Private vs As VScrollBar
    Private hs As HScrollBar

    ''' <summary>
    ''' Rows of the list. RowDrawCount and VScroll cast each entry to TabRow, so any other type
    ''' stored here fails at that cast.
    ''' </summary>
    Private m_items As ArrayList
    Private m_iColCount As Integer = 3          'Projektierte Spalten oder 'Maximale Sichtbare Spalten 
    Private m_bCornerRect As Boolean = False    '20.05.2008
#End Region

#Region "Konstruktor"
    Public Sub New()
        vs = New VScrollBar
        vs.Width = 20
        scrollWidth = vs.Width
        vs.Parent = Me
        vs.Visible = False
        vs.SmallChange = 1
        AddHandler vs.ValueChanged, AddressOf ScrollValueChanged

        hs = New HScrollBar
        hs.Height = 20
        scrollHeight = hs.Height
        hs.Parent = Me
        hs.Visible = False
        hs.SmallChange = 1
        AddHandler hs.ValueChanged, AddressOf ScrollValueChanged

        m_items = New ArrayList
    End Sub
#End Region

#Region "Properties"
    Protected Property ColCount() As Integer
        Get
            Return m_iColCount
        End Get
        Set(ByVal Value As Integer)
            m_iColCount = Value
            ' ReDim without Preserve discards the old widths: setting 4 leaves {0, 0, 0, 0}, and
            ' setting 0 leaves an empty array, for which ColDrawCount returns 1.
            ReDim m_iColWidths(m_iColCount - 1)
        End Set
    End Property
    Public Property ColumnWidths() As Integer()
        Get
            ' Returns the live array, so callers can change widths in place. Neither the getter
            ' nor the setter recalculates the scroll bars.
            Return Me.m_iColWidths
        End Get
        Set(ByVal Value As Integer())
            Me.m_iColWidths = Value
        End Set
    End Property

    Public Sub InitScrollSizes()
        ' Runs the resize logic without a real resize, so CalcDimensions recomputes the bars and
        ' the bitmap after rows or widths have changed.
        OnResize(Nothing)
    End Sub
    Public ReadOnly Property CornerRect() As Boolean
        Get
            CornerRect = m_bCornerRect
        End Get
    End Property

    Public ReadOnly Property Items() As ArrayList
        Get
            Return m_items
        End Get
    End Property
    Protected ReadOnly Property OffScreen() As Bitmap
        Get
            OffScreen = m_offScreen
        End Get
    End Property
    Protected ReadOnly Property VScrollBar() As VScrollBar
        Get
            VScrollBar = vs
        End Get
    End Property
    Protected ReadOnly Property HScrollBar() As HScrollBar
        Get
            HScrollBar = hs
        End Get
    End Property
#End Region

#Region "Event"
    Public Event SelectedIndexChanged As EventHandler

    Protected Overridable Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' cp is a VB Static local and is therefore kept per instance. A handler that calls back
        ' into this method while the event is running returns at once.
        Static cp As Boolean
        'Prevent re-entrancy
        If cp Then
            Exit Sub
        End If
        cp = True
        RaiseEvent SelectedIndexChanged(Me, e)
        cp = False
    End Sub
    Public Property SelectedIndex() As Int16
        Get
            Return m_selectedIndex
        End Get
        Set(ByVal Value As Int16)
            ' Raises SelectedIndexChanged directly on every assignment, even when the value is
            ' unchanged, without going through the re-entrancy guard in OnSelectedIndexChanged.
            m_selectedIndex = Value
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Public Property SelectedCol() As Int16
        Get
            Return m_selectedCol
        End Get
        Set(ByVal Value As Int16)
            m_selectedCol = Value
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty) '20.05.2008
        End Set
    End Property
    Protected Sub ScrollValueChanged(ByVal o As Object, ByVal e As EventArgs)
        Refresh()
    End Sub

    '08.02.2008 Neu
    Public Sub EnsureVisible(ByVal index As Integer)
        ' Scrolls only as far as needed. With vs.Value 10 and 5 drawable rows, index 17 sets
        ' vs.Value to 13 so that rows 13 to 17 show, index 8 sets it to 8, and index 12 leaves it
        ' unchanged.
        If index < vs.Value Then
            vs.Value = index
            Refresh()
        Else
            If index >= vs.Value + RowDrawCount Then
                vs.Value = index - RowDrawCount + 1
                Refresh()
            End If
        End If
    End Sub

#End Region

#Region "Key-Ereignisse"
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            ' Down and Up move the selection by one within vs.Minimum to vs.Maximum, bring it into
            ' view and redraw. Each step raises SelectedIndexChanged through the setter, and the
            ' base handler runs for every key.
            Case Keys.Down
                '20.02.2008
                If Me.SelectedIndex < vs.Maximum Then
                    Me.SelectedIndex += 1S
                    EnsureVisible(Me.SelectedIndex)
                    Refresh()
                End If
            Case Keys.Up
                If Me.SelectedIndex > vs.Minimum Then
                    Me.SelectedIndex -= 1S
                    EnsureVisible(Me.SelectedIndex)
                    Refresh()
                End If
        End Select
        MyBase.OnKeyDown(e)
    End Sub

#End Region

#Region "Berechungen"
    'NEU
    Protected ReadOnly Property RowDrawCount() As Integer
        Get
            ' An empty list counts as one row.
            If Items.Count = 0 Then Return 1
            'Berechnet wie viele komplette Zeilen anzeigt werden,
            'und gibt diese Zahl zurück

            'NEU  
            Dim h As Integer = ClientSize.Height
            ' The height of a visible horizontal bar is not available for rows.
            If HScrollBar.Visible Then h -= scrollHeight
            Dim sum, i As Integer

            i = vs.Value
            ' The sum starts with the height of row 0 and then adds rows after vs.Value. With h =
            ' 80 and rows 20 high, the loop stops at sum 80 and returns 4. With h = 90 it counts a
            ' fifth row that is only half visible.
            sum = CType(Items(0), TabRow).RowHeight
            RowDrawCount = 1
            While sum < h And i + 1 < Items.Count
                i += 1
                RowDrawCount += 1
                sum += CType(Items(i), TabRow).RowHeight
            End While
            'Hier hätte theoretisch auch das OffScreen- Bitmap angelegt werden können
            'durch Placement in einer Get oder Set Eigenschaft? 16.11.07
        End Get
    End Property


    'NEU
    Protected ReadOnly Property ColDrawCount() As Integer
        Get
            'Berechnet wieviele komplette Spalten angezeigt werden, und gibt diese Zahl zurück
            Dim w As Integer = ClientSize.Width, col As Integer
            Dim sum, i As Integer

            ' Reserves the vertical bar's width whenever there are more rows than RowDrawCount
            ' reports.
            If Items.Count > RowDrawCount Then
                w -= scrollWidth
            End If

            i = hs.Value
            If ColumnWidths.Length = 0 Then Return 1
            ' Same scheme as RowDrawCount. With widths {30, 50, 50}, hs.Value 0 and w 200, the
            ' sums 30, 80 and 130 end at the last column, giving 3.
            sum = ColumnWidths(0)
            col = 1
            While sum < w And i + 1 < ColumnWidths.Length
                i += 1
                col += 1
                sum += ColumnWidths(i)
            End While

            Return col
        End Get
    End Property


    'NEU 20.02.2008
    Protected Function HScroll() As Boolean
        Dim w As Integer = ClientSize.Width, col As Integer
        Dim sum As Integer = 0
        ' Always subtracts the vertical bar width, whether the bar is visible or not. For example,
        ' client width 120 leaves 100, and the widths 30 + 50 + 50 pass it at 130, so the result
        ' is True.
        w -= scrollWidth
        For Each col In ColumnWidths
            sum += col
            If sum > w Then
                Return True
            End If
        Next
        Return False
    End Function
    'NEU 20.02.2008
    Protected Function VScroll() As Boolean
        Dim h As Integer = ClientSize.Height, row As TabRow
        Dim sum As Integer = 0
        ' Mirrors HScroll, summing row heights against the client height minus the horizontal
        ' bar's height; the first row that pushes the sum past that limit returns True.
        h -= scrollHeight
        For Each row In Items
            sum += row.RowHeight
            If sum > h Then
                Return True
            End If
        Next
        Return False
    End Function


    'Diese Funktion berechnet die Form des Steuerelements
    Protected Sub CalcDimensions()
        Dim sbv As Integer = scrollWidth
        Dim sbh As Integer = scrollHeight

        ' Both counts are taken before the bars are shown or hidden below, so they reflect the
        ' previous visibility.
        Dim cdc As Integer = ColDrawCount
        Dim rdc As Integer = RowDrawCount
        '******* Berechnung, ob Scrollbar benötigt wird: 20.02.2008

        vs.Maximum = Items.Count
        ' A shown bar pages by the number of drawable rows or columns; a hidden bar gets
        ' Items.Count as its LargeChange.
        If VScroll() Then
            vs.Visible = True
            vs.LargeChange = rdc
        Else
            vs.Visible = False
            sbv = 0
            vs.LargeChange = Items.Count
        End If
        If HScroll() Then
            hs.Visible = True
            hs.LargeChange = cdc
        Else
            hs.Visible = False
            sbh = 0
            hs.LargeChange = Items.Count
        End If

        ' A new bitmap is created on every resize; a client area no larger than the visible bars
        ' (Mono resizes the new window at 0 x 0) keeps the old one.
        If ClientSize.Width > sbv AndAlso ClientSize.Height > sbh Then m_offScreen = New Bitmap(ClientSize.Width - sbv, ClientSize.Height - sbh, Drawing.Imaging.PixelFormat.Format32bppRgb)
        '*** Die folgende Abfrage wurde auch hier eingefügt - (Abfrage im ReDim)
        If sbv > 0 And sbh > 0 Then
            m_bCornerRect = True '20.05.2008
        End If
        ' The lower right corner stays free only when the other bar is needed: the vertical bar
        ' stops scrollHeight above the bottom if HScroll is True, and the horizontal bar stops
        ' scrollWidth before the right edge if VScroll is True.
        If HScroll() Then
            '*** vertikale Scrollbar setzen
            vs.Bounds = New Rectangle(ClientSize.Width - scrollWidth, 0, scrollWidth, ClientSize.Height - scrollHeight)
        Else
            vs.Bounds = New Rectangle(ClientSize.Width - scrollWidth, 0, scrollWidth, ClientSize.Height)
        End If
        If (VScroll()) Then
            '*** horizontale Scrollbar setzen
            hs.Bounds = New Rectangle(0, ClientSize.Height - scrollHeight, ClientSize.Width - scrollWidth, scrollHeight)
        Else
            hs.Bounds = New Rectangle(0, ClientSize.Height - scrollHeight, ClientSize.Width, scrollHeight)
        End If

        If Items.Count = 0 Then
            vs.Maximum = 0
            hs.Maximum = 0
        Else
            ' With a horizontal bar, the vertical maximum gets two steps beyond Items.Count;
            ' hs.Maximum is ColCount in both branches.
            If (HScroll()) Then
                vs.Maximum = Items.Count + 2
            Else
                vs.Maximum = Items.Count

            End If

            If (VScroll()) Then
                hs.Maximum = ColCount

            Else
                hs.Maximum = ColCount

            End If
        End If
    End Sub

#End Region

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        CalcDimensions()
    End Sub
    Protected Function CalcTextColor(ByVal backgroundColor As Color) As Color
        ' Chooses a contrasting text colour from the sum of R, G and B. For example, (200, 100,
        ' 50) sums to 350 and gives black, while (0, 0, 128) sums to 128 and gives white.
        ' Color.Empty gives black.
        If backgroundColor.Equals(Color.Empty) Then
            Return Color.Black
        Else

            Dim sum As Integer = CInt(backgroundColor.R) + CInt(backgroundColor.G) + CInt(backgroundColor.B)
            If sum > 256 Then
                Return Color.Black
            Else
                Return Color.White
            End If
        End If
    End Function
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        'necessary to prevent flickering
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The handlers are detached and the row list emptied before the base Dispose runs, whether
        ' disposing is True or False.
        RemoveHandler vs.ValueChanged, AddressOf ScrollValueChanged
        RemoveHandler hs.ValueChanged, AddressOf ScrollValueChanged
        Items.Clear()
        MyBase.Dispose(disposing)

    End Sub
End Class
