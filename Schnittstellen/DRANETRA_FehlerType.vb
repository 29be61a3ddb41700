''' <summary>
''' An error record and an I/O record, as 081_DRANETRA94's DRANETRA_Fehler(Anzahl, …) and DRANETRA_IO name them.
''' No caller reads a field of them.
''' </summary>
Public Class DRANETRA_FehlerType
End Class

Public Class DRANETRA_RATType
End Class
