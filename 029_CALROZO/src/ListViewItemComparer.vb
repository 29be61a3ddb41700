''' <summary>
''' Orders two delimited row strings by a single column: each string is split on the stored
''' separator, and the field at the column index is compared as a number or as text, depending on
''' that column's entry in the flag array.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer(Of String)
    Private _columnIndex As Integer
    Private _splitString As String
    Private _isNumericType As Boolean()
    Public Sub New(ByVal columnIndex As Integer, _
                   ByVal splitString As String, _
                   ByVal isNumericType As Boolean())
        _columnIndex = columnIndex
        _splitString = splitString
        _isNumericType = isNumericType
    End Sub

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare

        Dim strX As String = x.Split(_splitString)(_columnIndex)
        Dim strY As String = y.Split(_splitString)(_columnIndex)
        If _isNumericType(_columnIndex) Then
            ' Numeric mode puts "3" before "10", whereas the text comparison below would put "10"
            ' first.
            Return GetDoubleFromString(strX).CompareTo(GetDoubleFromString(strY))
        Else
            Return String.Compare(strX, strY)

        End If
    End Function



End Class
