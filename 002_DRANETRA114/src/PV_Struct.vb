''' <summary>
''' A mutable record with public fields and no logic. Numeric and Boolean fields start at zero or
''' False, Wert stays Nothing until an array is assigned, and LastChangeDate starts at
''' DateTime.MinValue.
''' </summary>
Public Class PV_Struct
    Public GlobalName As String
    Public VariablenTyp As Byte
    Public Kopplung As Byte
    Public StationsNR As Byte
    Public DatenBereich As Short
    Public Offset As Short
    Public Anzahl As Short
    Public Modus As Byte
    Public Intervall As Byte
    Public Vorgabe As Short
    Public GeändertFlag As Boolean
    Public SchreibenFlag As Boolean
    Public SchreibenZeitstempel As Long
    Public Reserve As Short
    Public Wert() As Short
    Public PV As Integer
    Public GR As Integer
    Public RemanentWert As Short
    Public LastChangeDate As DateTime
    Public Monitoring As Boolean
    Public ValidOnlineValue As Boolean
End Class
