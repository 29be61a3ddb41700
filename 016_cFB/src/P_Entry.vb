''' <summary>
''' One downtime reason for the top ten of Top10_Update: reason number (0 under one minute) and
''' downtime in minutes.
''' </summary>
Friend Structure P_Entry
    Dim Nummer As Integer
    Dim StZeit As Integer
End Structure

''' <summary>
''' Sorts P_Entry by StZeit, shortest first, so Top10_Update finds the ten longest at the end.
''' </summary>
Friend Class StZeit_Sortierer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return CType(x, P_Entry).StZeit.CompareTo(CType(y, P_Entry).StZeit)
    End Function
End Class
