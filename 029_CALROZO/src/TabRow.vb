''' <summary>
''' Holds one table row as an ArrayList of Cell objects plus a row height, built either from seven
''' strings with fixed styling or from ready-made cells.
''' </summary>
Friend Class TabRow
    Public m_Cells As ArrayList
    Private m_iHeight As Integer

    '---------------------------------------------------------------------------------------
    ' Procedure	:	RowHeight
    ' DateTime	:	05.01.2009 14:08
    ' Purpose	:   Zugriff auf die Member Variable Höhe 
    '---------------------------------------------------------------------------------------
    Public Property RowHeight As Integer
        Get
            ' Neither constructor sets the height, so it reads 0 until a value is assigned.
            Return m_iHeight
        End Get
        Set(value As Integer)
            m_iHeight = value
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure	:	Sub New()
    ' DateTime	:	05.01.2009
    ' Purpose	:	Konstruktor für einzeilige Meldungsübersicht
    '---------------------------------------------------------------------------------------
    Public Sub New(ByVal Values() As String)
        ' Values needs at least seven entries, indexes 0 to 6, or indexing throws; extra entries
        ' are ignored. Every cell is light gray with black size-8 text, bold except the fourth,
        ' with alignment 1 for indexes 1, 3, 4 and 5 and 0 for the rest.
        m_Cells = New ArrayList
        m_Cells.Add(New Cell(Values(0), Color.LightGray, Color.Black, 8, FontStyle.Bold, 0))
        m_Cells.Add(New Cell(Values(1), Color.LightGray, Color.Black, 8, FontStyle.Bold, 1))
        m_Cells.Add(New Cell(Values(2), Color.LightGray, Color.Black, 8, FontStyle.Bold, 0))
        m_Cells.Add(New Cell(Values(3), Color.LightGray, Color.Black, 8, FontStyle.Regular, 1))
        m_Cells.Add(New Cell(Values(4), Color.LightGray, Color.Black, 8, FontStyle.Bold, 1))
        m_Cells.Add(New Cell(Values(5), Color.LightGray, Color.Black, 8, FontStyle.Bold, 1))
        m_Cells.Add(New Cell(Values(6), Color.LightGray, Color.Black, 8, FontStyle.Bold, 0))
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure	:	Sub New
    ' DateTime	:	05.01.2009
    ' Purpose	:	Konstruktor für mehrzeilige Meldungsübersicht
    '---------------------------------------------------------------------------------------
    Public Sub New(ByVal Cells() As Cell)
        ' The ArrayList copies the array's references into a new list, so replacing array slots
        ' later leaves the row unchanged, though the Cell objects are shared; a Nothing array
        ' throws.
        m_Cells = New ArrayList(Cells)
    End Sub
End Class
