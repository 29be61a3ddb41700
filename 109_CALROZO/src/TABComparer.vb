''' <summary>
''' Implements IComparer, but Compare returns 0 for every pair, so all items count as equal.
''' </summary>
Public Class TABComparer
    Implements System.Collections.IComparer
    Public Modus As Integer
    Public Spalte As Integer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Return 0
    End Function


End Class
