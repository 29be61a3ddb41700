''' <summary>
''' Richtung beim Blättern durch Protokolldateien (DBReportPro).
''' </summary>
Public Enum TimeSliceDirection
    PreviousValues
    NextValues
End Enum
