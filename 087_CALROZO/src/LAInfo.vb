''' <summary>
''' Data for one line: address, color, width, type, drawing mode and two value arrays.
''' </summary>
Public Class LAInfo
    Public PVAdresse As PVADR
    Public Linienfarbe As Integer
    Public Linienbreite As Integer
    Public Linientyp As Linientyp
    Public Werte() As Short
    Public Werte_Kopie() As Short
    Public Zeichenmodus As Integer
End Class
