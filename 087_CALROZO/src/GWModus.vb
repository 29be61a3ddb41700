''' <summary>
''' Darstellung der Grenzwerte im DBReportPro.
''' </summary>
Public Enum GWModus
    Indicate
    Fill
    Gradient
End Enum
