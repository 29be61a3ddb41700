''' <summary>
''' Sorts delimited text rows by one column, chosen by column index. The separator is the first
''' character of splitString. Columns flagged in isNumericType are compared as Single values through
''' SingleTryParse; all other columns are compared with String.Compare.
''' </summary>
Public Class ListViewItemComparer
  Implements IComparer(Of String)

  Private _columnIndex As Integer
  Private _splitString As String
  Private _isNumericType As Boolean()

  Public Sub New(ByVal columnIndex As Integer, ByVal splitString As String, ByVal isNumericType As Boolean())
    Me._columnIndex = columnIndex
    Me._splitString = splitString
    Me._isNumericType = isNumericType
  End Sub

  Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
    ' Missing rows, rows that are too short and unparsable numbers sort before the others;
    ' errors give 0.
    Dim returnVal As Integer = 0
    Dim arr1() As String = Nothing
    Dim arr2() As String = Nothing

    Try
      If (x IsNot Nothing) AndAlso (y IsNot Nothing) Then
        ' The String argument is converted to Char, so only its first character is used as the
        ' separator.
        arr1 = x.Split(New Char() {Me._splitString})
        arr2 = y.Split(New Char() {Me._splitString})

        If (arr1.Length > Me._columnIndex) AndAlso (arr2.Length > Me._columnIndex) Then
          ' Numeric comparison applies only when the flag array is present and long enough to
          ' cover this column; otherwise the column is compared as text.
          If (Me._isNumericType IsNot Nothing) AndAlso (Me._isNumericType.Length > Me._columnIndex) AndAlso (Me._isNumericType(Me._columnIndex)) Then
            Dim float1, float2 As Single
            Dim parsed1 As Boolean = SingleTryParse(arr1(Me._columnIndex), float1)
            Dim parsed2 As Boolean = SingleTryParse(arr2(Me._columnIndex), float2)
            If parsed1 AndAlso parsed2 Then
              ' For example, with ';' as separator and column 1 numeric, "a;10" against "b;9"
              ' compares 10 with 9 and returns a positive value. As text, "10" would sort before
              ' "9".
              returnVal = float1.CompareTo(float2)
            Else
              returnVal = parsed1.CompareTo(parsed2)
            End If
          Else
            returnVal = String.Compare(arr1(Me._columnIndex), arr2(Me._columnIndex))
          End If
        Else
          returnVal = (arr1.Length > Me._columnIndex).CompareTo(arr2.Length > Me._columnIndex)
        End If
      Else
        returnVal = (x IsNot Nothing).CompareTo(y IsNot Nothing)
      End If
    Catch
      returnVal = 0
    Finally
      arr1 = Nothing
      arr2 = Nothing
    End Try

    Return returnVal
  End Function

End Class
