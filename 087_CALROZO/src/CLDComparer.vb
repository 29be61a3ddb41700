' Orders CControl objects ascending by FeldNum, so a sort using this IComparer puts lower field
' numbers first.
Imports System.Collections
Imports schnittstellen

Public Class CLDComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim ResultIcomparable As Integer
        Dim xAsCLD As [Global].CControl
        Dim yAsCLD As [Global].CControl
        ' CType throws an InvalidCastException for any argument that is not a CControl.
        xAsCLD = CType(x, [Global].CControl)
        yAsCLD = CType(y, [Global].CControl)
        If (IsNothing(xAsCLD)) Or (IsNothing(yAsCLD)) Then
            ResultIcomparable = 0
        Else
            If xAsCLD.FeldNum < yAsCLD.FeldNum Then
                ResultIcomparable = -1
            ElseIf xAsCLD.FeldNum > yAsCLD.FeldNum Then
                ResultIcomparable = 1
            Else
            End If
        End If
        ' Equal FeldNum values, or Nothing on either side, leave the default 0.
        Return ResultIcomparable
    End Function
End Class
