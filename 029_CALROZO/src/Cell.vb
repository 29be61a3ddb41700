''' <summary>
''' Holds one table cell's text, colors, font size, style and alignment as public fields; the
''' constructor sets all but m_Editable, which stays False.
''' </summary>
Friend Class Cell
    Public m_Text As String
    Public m_TextAlign As Integer
    Public m_BackColor As Color
    Public m_ForeColor As Color
    Public m_FontSize As Integer
    Public m_FontStyle As FontStyle
    Public m_Editable As Boolean

    Public Sub New(ByVal Text As String, ByVal BackColor As Color, ByVal ForeColor As Color, Optional ByVal FontSize As Integer = 8, Optional ByVal Style As FontStyle = FontStyle.Regular, Optional ByVal TextAlign As Integer = 0)
        m_Text = Text
        m_BackColor = BackColor
        m_ForeColor = ForeColor
        m_FontSize = FontSize
        m_FontStyle = Style
        m_TextAlign = TextAlign
    End Sub
End Class
