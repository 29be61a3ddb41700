''' <summary>
''' Holds the PV_Struct record of per-variable fields such as station, data area, offset, value and
''' sixteen bit names.
''' </summary>
Public Class Structs

    Structure PV_Struct
        Dim GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Short
        Dim sVorgabe As String
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim Reserve As Short
        Dim Wert As Short
        Dim PV As Byte
        Dim GR As Byte
        Dim BitNamen() As String
        Dim MPI_NR As Byte
        Dim FB As Byte
        Sub Initialize()
            ' Call Initialize before using BitNamen: the array field starts as Nothing, and this
            ' gives sixteen slots, indexes 0 to 15, each an empty string.
            ReDim BitNamen(15)
            For i = 0 To 15
                Me.BitNamen(i) = String.Empty
            Next
        End Sub
    End Structure


End Class
