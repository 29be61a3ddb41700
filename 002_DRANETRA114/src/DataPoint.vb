''' <summary>
''' One entry of GetAvailableDataPoints. Only the number of entries is read, so no member is mapped.
''' </summary>
Public Class DataPoint
End Class
